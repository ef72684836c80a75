Imports System.IO
Imports System.IO.Compression

''' <summary>
''' The firmware folder and the unpacking of firmware and language archives.
''' </summary>
Public Module FileHandling

    ''' <summary>
    ''' My Documents\Talroto\Zirc\FWdir, the same folder as DataPool_c.getFWDir.
    ''' </summary>
    Public ReadOnly Property FWDir As String
        Get
            Return My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Talroto\Zirc\FWdir"
        End Get
    End Property

    ''' <summary>
    ''' The folder that clearFWtemp empties and firmware archives are unpacked into.
    ''' </summary>
    Public ReadOnly Property FWtemp As String
        Get
            Return FWDir & "\FWtemp\"
        End Get
    End Property

    ''' <summary>
    ''' Unpacks every entry into folder, creating it, and overwrites files already there.
    ''' </summary>
    Public Sub ExtractZipFile(ByVal zipFile As String, ByVal folder As String)
        Directory.CreateDirectory(folder)
        Using archive As ZipArchive = Compression.ZipFile.OpenRead(zipFile)
            For Each entry As ZipArchiveEntry In archive.Entries
                Dim target As String = Path.Combine(folder, entry.FullName)
                If entry.Name = "" Then
                    Directory.CreateDirectory(target)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(target))
                    entry.ExtractToFile(target, True)
                End If
            Next
        End Using
    End Sub

End Module
