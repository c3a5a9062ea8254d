Imports System.Math
Imports System.ComponentModel
Imports System.Net.Sockets
Imports SharedDNSPlugin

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
            ' CInt throws on values of 2^31 and above, so those map to negatives; e.g. 2147483649
            ' gives -1.
            If Data < 2147483648UI Then
                Return CInt(Data)
            End If
            Return -CInt(Data - 2147483648UI)
        End Function

        Public Overloads Function Equals(ByVal other As MyIPv4) As Boolean Implements System.IEquatable(Of MyIPv4).Equals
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
            ' The array is kept by reference, so the caller must not change it while the address
            ' serves as a key.
            Data = ba
        End Sub

        ' tweaked Jenkins hash
        Public Overrides Function GetHashCode() As Integer
            Dim hash As UInt32 = 0
            For i As Integer = 0 To 15
                ' Sums go through ULong and are masked to 32 bits so they wrap instead of
                ' overflowing.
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
            ' Yields the same bit pattern as an unchecked cast, e.g. &HFFFFFFFF gives -1.
            Return -(Integer.MaxValue - CInt(hash And 2147483647UL)) - 1
        End Function

        Public Overloads Function Equals(ByVal other As MyIPv6) As Boolean Implements System.IEquatable(Of MyIPv6).Equals
            ' Both arrays hold 16 bytes, as the constructor enforces.
            For i As Integer = 0 To 15
                If Data(i) <> other.Data(i) Then
                    Return False
                End If
            Next
            Return True
        End Function

    End Class
#End Region

End Class
