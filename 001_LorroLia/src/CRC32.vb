''' <summary>
''' CRC-32 of a whole stream, handed on to System.IO.Hashing.
''' </summary>
Public Class CRC32

    ''' <summary>
    ''' Reads the stream from its current position to the end; "123456789" gives "CBF43926".
    ''' </summary>
    Public Shared Function GetCrc32String(ByVal stream As IO.Stream) As String
        Dim crc As New System.IO.Hashing.Crc32()
        crc.Append(stream)
        Return crc.GetCurrentHashAsUInt32().ToString("X8")
    End Function

End Class
