Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Builds Intel HEX firmware files, zipped into the firmware folder as the back end expects them.
''' </summary>
Module FirmwareFiles

    Function HexLine(ByVal typ As Byte, ByVal adresse As Integer, ByVal daten As Byte()) As String
        Dim bytes As New List(Of Byte) From {CByte(daten.Length), CByte(adresse >> 8), CByte(adresse And 255), typ}
        bytes.AddRange(daten)
        Dim summe As Integer = 0
        For Each b As Byte In bytes
            summe += b
        Next
        bytes.Add(CByte((256 - (summe And 255)) And 255))
        Return ":" & String.Concat(bytes.Select(Function(b) b.ToString("X2")))
    End Function

    ''' <summary>
    ''' Data rows of 16 bytes from address 0; row r holds the bytes r*16+i (mod 256).
    ''' </summary>
    Function HexText(ByVal zeilen As Integer) As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine(HexLine(4, 0, {0, 0}))
        For r As Integer = 0 To zeilen - 1
            sb.AppendLine(HexLine(0, r * 16, Enumerable.Range(r * 16, 16).Select(Function(x) CByte(x And 255)).ToArray()))
        Next
        sb.AppendLine(":00000001FF")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Zips one entry into FWDir under zipName and gives its full path.
    ''' </summary>
    Function ZipInFWDir(ByVal zipName As String, ByVal entryName As String, ByVal text As String) As String
        Directory.CreateDirectory(LorroLia.FileHandling.FWDir)
        Dim pfad As String = Path.Combine(LorroLia.FileHandling.FWDir, zipName)
        File.Delete(pfad)
        Using archiv As ZipArchive = ZipFile.Open(pfad, ZipArchiveMode.Create)
            Using w As New StreamWriter(archiv.CreateEntry(entryName).Open())
                w.Write(text)
            End Using
        End Using
        Return pfad
    End Function

End Module
