''' <summary>
''' Options of one hosts file instance: the hosts file's path and the TTL of its answers.
''' </summary>
Public Class OptionsUI
    Inherits WelviLix.SimpleDNS.Plugin.OptionsUI

    ''' <summary>
    ''' Its text becomes the second value of SaveData and so the path that HostsFile.LoadConfig
    ''' reads.
    ''' </summary>
    Private ReadOnly PathBox As New TextBox With {.Location = New Drawing.Point(8, 24), .Width = 300}
    ''' <summary>
    ''' The maximum keeps any saved TTL within what Integer.Parse in HostsFile.LoadConfig accepts;
    ''' 3600 is the TTL of a new instance.
    ''' </summary>
    Private ReadOnly TTLBox As New NumericUpDown With {.Location = New Drawing.Point(8, 72), .Maximum = Integer.MaxValue, .Value = 3600}

    Public Sub New()
        Controls.Add(New Label With {.Text = "Hosts file:", .Location = New Drawing.Point(8, 4), .AutoSize = True})
        Controls.Add(PathBox)
        Controls.Add(New Label With {.Text = "TTL in seconds:", .Location = New Drawing.Point(8, 52), .AutoSize = True})
        Controls.Add(TTLBox)
        Size = New Drawing.Size(320, 100)
    End Sub

    Public Overrides Sub LoadData(ByVal config As String)
        ' An empty config means a new instance, so the default path and TTL stay in place.
        If config = "" Then Return
        Dim arr = PipeDecode(config)
        PathBox.Text = arr(1)
        TTLBox.Value = Integer.Parse(arr(2))
    End Sub

    Public Overrides Function ValidateData() As Boolean
        ' Only existence is checked, at save time; the file's content is first read when the
        ' service starts.
        If IO.File.Exists(PathBox.Text) Then Return True
        MessageBox.Show("Hosts file not found: " & PathBox.Text, "Hosts File")
        Return False
    End Function

    Public Overrides Function SaveData() As String
        ' Writes the same three values, in the same order, that HostsFile.LoadConfig reads.
        Return PipeEncode({"1", PathBox.Text, TTLBox.Value.ToString()})
    End Function

End Class
