''' <summary>
''' Sending the firmware rows that UpdateDatenBereitstellen prepared.
''' </summary>
Partial Public Class MX1_c

    ''' <summary>
    ''' Sends rows 1 to UpdateArrayZeilenAnzahl - 1 of UpdateArray, 21 bytes a row in one write.
    ''' After each row the unit answers ACK (6); another byte or a timeout sends the row again, and
    ''' the third failed send of one row stops the update.
    ''' </summary>
    Private Sub sende_update_streamMX1(ByVal e As Object)
        Const ACK As Byte = 6
        Dim zeile(20) As Byte
        momFortschritt = 0
        For z As Integer = 1 To UpdateArrayZeilenAnzahl - 1
            For i As Integer = 0 To 20
                zeile(i) = UpdateArray(z, i)
            Next
            Dim versuche As Integer = 0
            Do
                versuche += 1
                writeData(zeile, 0, zeile.Length)
                Dim antwort As Integer = -1
                Try
                    antwort = ReadByte()
                Catch ex As Exception
                End Try
                If antwort = ACK Then Exit Do
                If versuche = 3 Then
                    Log_c.writeProtokoll("MX1 Update abgebrochen in Zeile " & z.ToString)
                    Exit Sub
                End If
            Loop
            momFortschritt = CInt(z / (UpdateArrayZeilenAnzahl - 1) * 100)
        Next
        Log_c.writeProtokoll("MX1 Update fertig")
        If UpdateFertig IsNot Nothing Then UpdateFertig()
    End Sub

End Class
