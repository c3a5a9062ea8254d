' Loads a hosts file into four in-memory maps and answers name-to-address and address-to-name
' queries from them. The constructor fills every map and the two lookup methods only read them.
' Forward maps are split by address family, so one name can hold both an IPv4 and an IPv6 address.
' Reverse maps use MyIPv4 and MyIPv6 as keys because these wrap the address bytes with value
' equality and a matching hash.
Imports System.Math
Imports System.ComponentModel
Imports System.Net.Sockets
Imports WelviLix.SimpleDNS.Plugin

Partial Friend Class ListOfHosts

#Region "Friend Class: MyIPv4: an IP4 address as UInt32 with IEquatable Interface"
    Friend Class MyIPv4
        Implements IEquatable(Of MyIPv4)

        Friend ReadOnly Data As UInt32

        Public Sub New(ByVal ba As Byte())
            If ba.Length <> 4 Then
                Throw New System.ArgumentException("Length of byte array not 4")
            End If
            Data = CUInt(ba(0)) << 24 Or
                   CUInt(ba(1)) << 16 Or
                   CUInt(ba(2)) << 8 Or
                   CUInt(ba(3))
        End Sub

        Public Overrides Function GetHashCode() As Integer
            ' Addresses below 2^31 hash to themselves. Higher ones become negative: 2147483649
            ' gives -1, while 2147483648 gives 0 and so shares a hash with 0.0.0.0.
            If Data < 2147483648UI Then
                Return CInt(Data)
            End If
            Return -CInt(Data - 2147483648UI)
        End Function

        Public Overloads Function Equals(ByVal other As MyIPv4) As Boolean Implements System.IEquatable(Of MyIPv4).Equals
            ' Dictionary's default comparer calls this IEquatable overload, so keys match by
            ' value.
            Return Data = other.Data
        End Function
    End Class
#End Region

#Region "Friend Class: MyIPv6: an IP6 address as byte array with IEquatable Interface"
    ' <summary>
    ' An IPv6 address based on a byte array, with IEquatable implemented to make a Dictionary key possible.
    ' </summary>
    Friend Class MyIPv6
        Implements IEquatable(Of MyIPv6)

        Friend ReadOnly Data As Byte()

        Public Sub New(ByVal ba As Byte())
            If ba.Length <> 16 Then
                Throw New System.ArgumentException("Length of byte array not 16")
            End If
            ' The array is held as given, so it must not be changed while the object is a
            ' dictionary key.
            Data = ba
        End Sub

        ' tweaked Jenkins hash
        Public Overrides Function GetHashCode() As Integer
            Dim hash As UInt32 = 0
            For i As Integer = 0 To 15
                ' Each step is masked to 32 bits through a ULong, because VB checks integer
                ' overflow by default and the hash relies on wraparound.
                hash = CUInt((CULng(hash) + Data(i)) And &HFFFFFFFFUL)
                hash = CUInt((CULng(hash) + (hash << 10)) And &HFFFFFFFFUL)
                hash = hash Xor (hash >> 6)
            Next i
            hash = CUInt((CULng(hash) + (hash << 3)) And &HFFFFFFFFUL)
            hash = hash Xor (hash >> 11)
            hash = CUInt((CULng(hash) + (hash << 15)) And &HFFFFFFFFUL)
            If hash < 2147483648L Then
                Return CInt(hash)
            End If
            ' Reinterprets the bits as two's complement: 2^31 maps to Integer.MinValue and 2^32-1
            ' maps to -1.
            Return -(Integer.MaxValue - CInt(hash And Integer.MaxValue)) - 1
        End Function

        Public Overloads Function Equals(ByVal other As MyIPv6) As Boolean Implements System.IEquatable(Of MyIPv6).Equals
            For i As Integer = 0 To 15
                If Data(i) <> other.Data(i) Then
                    Return False
                End If
            Next
            Return True
        End Function

    End Class
#End Region

    ''' <summary>
    ''' Forward maps use name keys and reverse maps use address keys; later writes in the
    ''' constructor overwrite earlier ones.
    ''' </summary>
    Private ReadOnly Forward4 As New Dictionary(Of DomainName, IPAddress)
    Private ReadOnly Forward6 As New Dictionary(Of DomainName, IPAddress)
    Private ReadOnly Reverse4 As New Dictionary(Of MyIPv4, DomainName)
    Private ReadOnly Reverse6 As New Dictionary(Of MyIPv6, DomainName)

    ' <summary>
    ' Reads a hosts file: each line an address, then one or more names; '#' starts a comment.
    ' It is read from the last line up, so that the first entry of a name or address wins.
    ' </summary>
    Friend Sub New(ByVal path As String)
        For Each line In IO.File.ReadAllLines(path).Reverse()
            ' Drops any text after '#' and splits on spaces and tabs. Lines without an address and
            ' at least one name, or whose first field does not parse as an address, are skipped.
            Dim fields = line.Split("#"c)(0).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Dim ip As IPAddress = Nothing
            If fields.Length < 2 OrElse Not IPAddress.TryParse(fields(0), ip) Then Continue For
            Dim names = fields.Skip(1).Select(AddressOf DomainName.Parse).ToArray()
            Dim forward = If(ip.AddressFamily = AddressFamily.InterNetwork, Forward4, Forward6)
            For Each name In names
                forward(name) = ip
            Next
            If ip.AddressFamily = AddressFamily.InterNetwork Then
                ' The reverse entry uses only the first name on the line.
                Reverse4(New MyIPv4(ip.GetAddressBytes())) = names(0)
            Else
                Reverse6(New MyIPv6(ip.GetAddressBytes())) = names(0)
            End If
        Next
    End Sub

    Friend Function Lookup(ByVal name As DomainName, ByVal family As AddressFamily) As IPAddress
        Dim ip As IPAddress = Nothing
        Dim forward = If(family = AddressFamily.InterNetwork, Forward4, Forward6)
        ' If the name is absent, ip stays Nothing, and that is what the caller gets.
        forward.TryGetValue(name, ip)
        Return ip
    End Function

    Friend Function LookupReverse(ByVal ip As IPAddress) As DomainName
        Dim name As DomainName = Nothing
        If ip.AddressFamily = AddressFamily.InterNetwork Then
            Reverse4.TryGetValue(New MyIPv4(ip.GetAddressBytes()), name)
        Else
            Reverse6.TryGetValue(New MyIPv6(ip.GetAddressBytes()), name)
        End If
        Return name
    End Function

End Class
