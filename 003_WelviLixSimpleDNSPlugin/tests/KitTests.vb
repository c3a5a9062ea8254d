Option Strict On
Option Explicit On

Public Class KitTests

    <Fact>
    Public Sub DomainNameParsesWalksUpAndIgnoresCase()
        Dim name = DomainName.Parse("www.Example.com.")
        Assert.Equal(3, name.SegmentCount())
        Assert.Equal("Example.com", name.Parent().ToString())
        ' Three labels take three Parent calls to reach the root, which has no labels.
        Assert.Equal(0, name.Parent().Parent().Parent().SegmentCount())
        Assert.Equal(0, DomainName.Parse(".").SegmentCount())
        Assert.Equal(0, DomainName.Parse("").SegmentCount())
        ' The key is looked up with a differently cased name, which works only because GetHashCode
        ' and Equals both ignore case.
        Dim table As New Dictionary(Of DomainName, Integer) From {{DomainName.Parse("WWW.example.COM"), 1}}
        Assert.Equal(1, table(name))
    End Sub

    <Fact>
    Public Sub DomainNameRefusesBadLabels()
        Assert.Throws(Of FormatException)(Function() DomainName.Parse("a..b"))
        ' A label of 64 characters is one over the limit of 63.
        Assert.Throws(Of FormatException)(Function() DomainName.Parse(New String("x"c, 64) & ".com"))
    End Sub

    <Fact>
    Public Sub PipeEncoderRoundTripsEveryValue()
        Dim values = {"a|b", "c\", "", "\|"}
        ' The values include the separator, the escape character, an empty value and both
        ' together, so for example "\|" is written as "\\\|".
        Assert.Equal(values, PipeDecode(PipeEncode(values)))
        ' Empty text decodes to one empty value rather than to none.
        Assert.Equal({""}, PipeDecode(""))
    End Sub

End Class
