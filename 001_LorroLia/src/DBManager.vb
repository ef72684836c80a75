Imports System.Data
Imports System.Data.OleDb
Public Class DBManager
    Private SWVersion As New ZIMOSWDBDataSet.SWVersionDataTable
    Private Beschreibung As New ZIMOSWDBDataSet.BeschreibungDataTable
    Private ProduktTyp As New ZIMOSWDBDataSet.ProduktTypDataTable

    Dim myOleDbConnection As New OleDbConnection
    Dim cct As String = ControlChars.Tab

    '##############################################
    'Singleton mehr als ein DBManager kann nicht sein!
    Private Shared myDBMannagerInctance As DBManager
    Public Shared ReadOnly Property GetInstance() As DBManager
        Get
            If myDBMannagerInctance Is Nothing Then
                myDBMannagerInctance = New DBManager
            End If
            Return myDBMannagerInctance
        End Get
    End Property

    '##############################################
    'Connect DB
    Public WriteOnly Property connectString As String
        Set(ByVal Value As String)

            ' The connection string is the prefix from the settings plus the value given here, and
            ' the connection is opened at once. An open failure is only shown in a message box, so
            ' the caller gets no error back.
            Me.myOleDbConnection.ConnectionString = My.Settings.ZIMODBconnFirst & Value
            Try
                Me.myOleDbConnection.Open()
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        End Set
    End Property
    '##############################################
    'Einlesen von Daten aus der Access DB..
    Public Sub readAccess()
        ' Reloads all three cached tables from the database. Each insert method calls this
        ' afterwards so that the lookups below also see the new rows.
        Me.readAccesTabel("SWVersion", SWVersion)
        Me.readAccesTabel("ProduktTyp", Me.ProduktTyp)
        Me.readAccesTabel("Beschreibung", Me.Beschreibung)
    End Sub
    ''' <summary>
    ''' Each call builds its own select command on the shared connection. The first Fill goes into a
    ''' DataSet that is never used; the second Fill puts the rows into the typed table passed in.
    ''' The table is not cleared first, so what happens to rows already in it depends on the table's
    ''' key.
    ''' </summary>
    Private Sub readAccesTabel(ByVal TabelName As String, ByRef tabel As DataTable) 'muss ich ByRef machen, weil er so unterschiedliche Objekte vom typt Datatable bekommt.
        Dim myOleDbCommand As New OleDbCommand
        myOleDbCommand.Connection = myOleDbConnection
        myOleDbCommand.CommandText = "select * from " & TabelName

        Dim myDataSet As New DataSet
        Dim myOleDbDataAdapter As New OleDbDataAdapter
        myOleDbDataAdapter.SelectCommand = myOleDbCommand
        myOleDbDataAdapter.Fill(myDataSet, TabelName)
        'diese Ausgabe in eine Datatable pushen..
        myOleDbDataAdapter.Fill(tabel)
    End Sub
    '##############################################
    'EinfügenMethoden der LocalDB mit SW, Beschreibung und Produktennamen
    Public Sub insertSW(ByVal str As String)
        Dim myOleDbCommand As New OleDbCommand
        myOleDbCommand.Connection = myOleDbConnection
        Dim myColumns As String = " (ProduktID, Hnr, Nnr, Rev, Vtxt, stable, FileLink, BeschreibungsID, Datum, InternVersion) "
        myOleDbCommand.CommandText = "INSERT INTO SWVersion" & myColumns & str
        myOleDbCommand.ExecuteNonQuery()
        Me.readAccess()
    End Sub
    ''' <summary>
    ''' ProduktID, Hnr, Nnr, Rev, BeschreibungsID and Datum are put into the SQL text exactly as
    ''' given, so each must already be a valid Access literal. stable becomes True or False, which
    ''' Access reads as a boolean.
    ''' </summary>
    Public Sub insertSW(ByVal ProduktID As String, ByVal Hnr As String, ByVal Nnr As String, _
                        ByVal Rev As String, ByVal Vtxt As String, ByVal stable As Boolean, _
                        ByVal FileLink As String, ByVal BeschreibungsID As String, ByVal Datum As String, _
                        ByVal InternVersion As String)
        Dim myOleDbCommand As New OleDbCommand
        myOleDbCommand.Connection = myOleDbConnection
        Dim myColumns As String = " (ProduktID, Hnr, Nnr, Rev, Vtxt, stable, FileLink, BeschreibungsID, Datum, InternVersion) "
        myOleDbCommand.CommandText = "INSERT INTO SWVersion" & myColumns & _
                                    "VALUES (" & ProduktID & "," & Hnr & "," & Nnr & "," & Rev & ",?," & _
                                    stable.ToString & ",?," & _
                                    BeschreibungsID & "," & Datum & ",?);"
        ' OleDb binds ? markers by position, not by name, so these three AddWithValue calls must
        ' stay in the same order as the markers: Vtxt, then FileLink, then InternVersion.
        myOleDbCommand.Parameters.AddWithValue("Vtxt", Vtxt)
        myOleDbCommand.Parameters.AddWithValue("FileLink", FileLink)
        myOleDbCommand.Parameters.AddWithValue("InternVersion", InternVersion)
        myOleDbCommand.ExecuteNonQuery()
        Me.readAccess()

    End Sub
    ''' <summary>
    ''' The four texts are escaped in place by MaskBeschreibung and then put inside single quotes.
    ''' After the insert the tables are reloaded, and the ID of the new row is returned so it can be
    ''' used as BeschreibungsID in insertSW.
    ''' </summary>
    Public Function insertBeschreibung(ByVal DE As String, ByVal EN As String, ByVal TitleDE As String, ByVal TitleEN As String) As Integer
        Me.MaskBeschreibung(DE)
        Me.MaskBeschreibung(EN)
        Me.MaskBeschreibung(TitleDE)
        Me.MaskBeschreibung(TitleEN)

        Dim myOleDbCommand As New OleDbCommand
        myOleDbCommand.Connection = myOleDbConnection
        Dim myColumns As String = " ( DE, EN, TitelDE, TitelEN) VALUES ('"
        myOleDbCommand.CommandText = "INSERT INTO Beschreibung" & myColumns & DE & "','" & EN & "','" & TitleDE & "','" & TitleEN & "')"
        myOleDbCommand.ExecuteNonQuery()
        Me.readAccess()

        Return getlastID("Beschreibung")
    End Function
    Private Sub MaskBeschreibung(ByRef text As String)
        ' Example: a'b|c first becomes a''b|c and then a''b' & chrw$(124) & 'c. Wrapped in quotes
        ' by insertBeschreibung, Access joins the parts again into a'b|c.
        Dim maskText As String = Replace(text, "'", "''") 'Jede ' wird verdoppelt in der Access db
        'je jedes | muss ersetzt werden.. weil ich es als Trennzeichen benutze.. kein +=
        maskText = Replace(maskText, "|", "' & chrw$(124) & '")
        text = maskText
    End Sub
    Private Function getlastID(ByVal Tabelname As String) As Integer
        Dim myOleDbCommand As New OleDbCommand
        myOleDbCommand.Connection = myOleDbConnection
        ' Last is an Access aggregate that gives the ID of the table's last record.
        ' insertBeschreibung calls it right after its insert to learn the new row's ID.
        myOleDbCommand.CommandText = "select Last (ID) from " & Tabelname
        Return CInt(myOleDbCommand.ExecuteScalar)
    End Function
    '##############################################
    'Schreiben von Daten aus der Access DB..
    Public Sub writeSWVersion()

        ' Header line: every column name is tab-separated, and ProduktID is shortened to ProdID.
        For Each curr_col As DataColumn In SWVersion.Columns
            If curr_col.ColumnName = "ProduktID" Then
                Console.Write("ProdID" & ControlChars.Tab)
            Else
                Console.Write(curr_col.ColumnName & ControlChars.Tab)
            End If
        Next
        Console.WriteLine()

        For Each curr_row As DataRow In SWVersion.Rows
            For i As Integer = 0 To SWVersion.Columns.Count - 1
                If curr_row.Item(i) Is DBNull.Value Then
                    Console.Write("Null" & cct)
                Else
                    ' Column 1 is printed as the product name found in ProduktTyp, not as the raw
                    ' ID. A DBNull in that column is caught just above and printed as Null.
                    If i = 1 Then
                        Console.Write(Me.getProduktName(curr_row) & cct)
                    Else
                        Console.Write(curr_row.Item(i).ToString & cct)
                    End If
                End If
            Next
            Console.WriteLine("")
        Next
    End Sub
    Public Sub writeSWRow(ByVal row As System.Data.DataRow)

        ' Prints the row in the same tab-separated layout as writeSWVersion. The column count is
        ' taken from the cached SWVersion table, so row must come from a table with that layout.
        For i As Integer = 0 To SWVersion.Columns.Count - 1
            If row.Item(i) Is DBNull.Value Then
                Console.Write("Null" & cct)
            Else
                If i = 1 Then
                    Console.Write(Me.getProduktName(row) & cct)
                Else
                    Console.Write(row.Item(i).ToString & cct)
                End If
            End If
        Next
        Console.WriteLine("")

    End Sub
    '##############################################
    'lese aus der DB
    Public Function getNewestSW(ByVal Productname As String) As ZIMOSWDBDataSet.SWVersionRow
        'Erste Frage, Welche Nummer gehört zum Produkt..
        Dim ProduktID As Integer = Me.getProduktID(Productname)

        'Welche Hns gehören zum ProduktID
        Dim swRows() As ZIMOSWDBDataSet.SWVersionRow = SWVersion.Select("ProduktID='" & ProduktID.ToString & "'")

        'Welcher Hns ist der aktuellste? höchste HNR.. für NNR und Rev gilt das gleiche..
        Dim maxHns As Date = Nothing
        ' maxHns starts at Date.MinValue, so the first pass finds the latest Datum among this
        ' product's rows. The second pass returns the first row with that date. With no rows for
        ' the product, Nothing is returned.
        For Each currRow As ZIMOSWDBDataSet.SWVersionRow In swRows
            If maxHns < currRow.Datum Then maxHns = currRow.Datum
        Next
        For Each currRow As ZIMOSWDBDataSet.SWVersionRow In swRows
            If currRow.Datum = maxHns Then Return currRow
        Next
        'Wenn ich hier her gekommen bin..
        Return Nothing

    End Function
    ''' <summary>
    ''' Looks up the product ID by name and then the row matching all four numbers. If nothing
    ''' matches, row(0) throws IndexOutOfRangeException instead of returning Nothing.
    ''' </summary>
    Public Function getSWDatafromName(ByVal Productname As String, ByVal Hnr As Integer, ByVal Nnr As Integer, ByVal Rev As Integer) _
                                                            As ZIMOSWDBDataSet.SWVersionRow
        Dim ProduktID As Integer = Me.getProduktID(Productname)
        Dim row() As ZIMOSWDBDataSet.SWVersionRow = SWVersion.Select("ProduktID = " & ProduktID.ToString & " and Hnr=" & Hnr.ToString _
                                            & " and Nnr=" & Nnr.ToString & " and Rev=" & Rev.ToString)
        Return row(0)
    End Function
    Public Function getSWDatafromID(ByVal ProductID As String, ByVal Hnr As Integer, ByVal Nnr As Integer, ByVal Rev As Integer) _
                                                            As ZIMOSWDBDataSet.SWVersionRow
        ' Same lookup as getSWDatafromName, but the product ID is passed in directly. It throws in
        ' the same way when nothing matches.
        Dim row() As ZIMOSWDBDataSet.SWVersionRow = SWVersion.Select("ProduktID = " & ProductID.ToString & " and Hnr=" & Hnr.ToString _
                                            & " and Nnr=" & Nnr.ToString & " and Rev=" & Rev.ToString)
        Return row(0)
    End Function

    ''' <summary>
    ''' Copies every cached SWVersion row of the product into a new list. With no match the list is
    ''' empty.
    ''' </summary>
    Public Function getAllSWData(ByVal ProductID As Integer) As List(Of ZIMOSWDBDataSet.SWVersionRow)
        Dim swRows() As ZIMOSWDBDataSet.SWVersionRow = SWVersion.Select("ProduktID = '" & ProductID.ToString & "'")
        Dim myReturn As New List(Of ZIMOSWDBDataSet.SWVersionRow)
        For Each swr As ZIMOSWDBDataSet.SWVersionRow In swRows
            myReturn.Add(swr)
        Next
        Return myReturn
    End Function
    Public Function getAllSWData(ByVal ProductName As String) As List(Of ZIMOSWDBDataSet.SWVersionRow)
        Dim ProductID As Integer = Me.getProduktID(ProductName)
        Return Me.getAllSWData(ProductID)
    End Function

    Public Function getProduktID(ByVal ProductName As String) As Integer
        ' Throws IndexOutOfRangeException when no product has this name. If names repeat, the
        ' first match wins.
        Dim row() As ZIMOSWDBDataSet.ProduktTypRow = ProduktTyp.Select("ProduktName = '" & ProductName & "'")
        Return row(0).ID
    End Function
    ''' <summary>
    ''' Returns every cached ProduktTyp row whose HT column equals DeviceHauptType. The list may be
    ''' empty.
    ''' </summary>
    Public Function getProduktIDs(ByVal DeviceHauptType As Integer) As List(Of ZIMOSWDBDataSet.ProduktTypRow)
        Dim row() As ZIMOSWDBDataSet.ProduktTypRow = ProduktTyp.Select("HT = '" & DeviceHauptType.ToString & "'")

        Dim myList As New List(Of ZIMOSWDBDataSet.ProduktTypRow)
        For Each k As ZIMOSWDBDataSet.ProduktTypRow In row
            myList.Add(k)
        Next

        Return myList
    End Function
    Public Function getAllProduktNames() As List(Of String)
        ' Unlike the other lookups, this one queries the database directly into a fresh table, so
        ' it does not depend on readAccess or readDataFromXML having run.
        Dim cmd As New OleDbCommand("select * from ProduktTyp")
        cmd.Connection = Me.myOleDbConnection
        Dim da As New OleDbDataAdapter()
        da.SelectCommand = cmd
        Dim ds As New System.Data.DataSet
        da.Fill(ds, "ProduktTyp")
        Dim dt As New ZIMOSWDBDataSet.ProduktTypDataTable
        da.Fill(dt)

        Dim myList As New List(Of String)
        For Each k As ZIMOSWDBDataSet.ProduktTypRow In dt
            myList.Add(k.ProduktName)
        Next

        Return myList
    End Function

    '##############################################
    'Export in xml
    Public Sub writeDataToXML(ByVal path As String)
        ' The file names here are the same ones that uploadXML, downloadXML and readDataFromXML
        ' use, so the exported tables can be uploaded and later read back.
        Me.SWVersion.WriteXml(path & "\SWVersion.xml")
        Me.Beschreibung.WriteXml(path & "\Beschreibung.xml")
        Me.ProduktTyp.WriteXml(path & "\ProduktTyp.xml")
    End Sub

    '##############################################
    'export nach P:
    'nur die tabellen exportieren
    Public Sub writeXML_on_P_Laufwerk()
        ' The tables are reloaded from Access first, so the export reflects the database rather
        ' than a cache that may have been replaced from XML.
        Me.readAccess()
        Me.writeDataToXML(My.Settings.ZIMOP_pfad)
    End Sub

    '##############################################
    'uploade xml files
    Public Sub uploadXML()
        ' Each file is uploaded in its own retry loop, so cancelling one does not stop the next
        ' one from being tried.
        Me.uploadFF(My.Settings.ZIMOP_pfad & "\SWVersion.xml")
        Me.uploadFF(My.Settings.ZIMOP_pfad & "\Beschreibung.xml")
        Me.uploadFF(My.Settings.ZIMOP_pfad & "\ProduktTyp.xml")
    End Sub

    '##############################################
    ': getBeschreibung gibt den Beschreibungstext entsprechend des ENs zurück..
    Public Function getBeschreibung(ByVal ID As Integer, Optional ByVal EN As Boolean = False) As String
        ' ID selects the row and EN selects the language column: German by default, English when
        ' EN is True. It throws when no row has this ID.
        Dim BeschreibungsRow() As ZIMOSWDBDataSet.BeschreibungRow = Me.Beschreibung.Select("ID = '" & ID.ToString & "'")
        If Not EN Then
            Return BeschreibungsRow(0).DE
        Else
            Return BeschreibungsRow(0).EN
        End If
    End Function

    '##############################################
    ': getProduktName gibt den Namen zur ProduktID der SWVersion zurück
    Private Function getProduktName(ByVal SWVersionsRow As ZIMOSWDBDataSet.SWVersionRow) As String
        ' Throws when the ProduktID of the row is not in the cached ProduktTyp table.
        Dim ProduktTypRow() As ZIMOSWDBDataSet.ProduktTypRow = Me.ProduktTyp.Select("ID = '" & SWVersionsRow.ProduktID & "'")
        Return ProduktTypRow(0).ProduktName
    End Function


    '##############################################
    ': uploadFF lädt eine datei vom localen Computer auf den Update-Server hoch
    'nieIfAbfragen, ich finde caseNothere netter.
    'da gibt es keine Else Anweisung
    Public Sub uploadFF(ByRef sourfile As String)
        Dim destfile As String
        ' The loop ends only on success or when the user picks Cancel. Choosing Retry falls
        ' through the Select and the upload is tried again.
        Do
            Try
                'Wird benötigt um den destination pfad zu erstellen..
                Dim fileName As String = System.IO.Path.GetFileName(sourfile)
                'in den Pfad die Website zuschreiben.
                destfile = "ftp://" & My.Settings.UpdateServer & "/update/" & fileName
                ' The target is the update folder on the FTP server, keeping the source file name.
                ' True shows the progress dialog and 1000 is the connection timeout in
                ' milliseconds.
                My.Computer.Network.UploadFile(sourfile, destfile, "<FTP_USER>", "<FTP_PASSWORD>", True, 1000)
                MsgBox("Datei erfolgreich hochgeladen")
                Exit Do 'den loop beenden
            Catch ex As Exception
                Select Case MsgBox("sorry es ist ein Fehler aufgetreten" & ex.ToString, MsgBoxStyle.RetryCancel)
                    Case MsgBoxResult.Cancel
                        MsgBox("Die Datei " & sourfile & "wurde nicht hochgeladen es könnten Daten Inkonsistenzen auftreten!", MsgBoxStyle.Critical)
                        Exit Do
                End Select
            End Try
        Loop
    End Sub
    '##############################################
    ': saveFF speicher eine Datei vom gesamm.. ich mein PC auf den gemeinsam genutzen..
    Public Sub saveFF(ByRef sourfile As String)
        Dim fileName As String = System.IO.Path.GetFileName(sourfile)
        ' Confirms before overwriting. After the user agrees, CopyFile is called with overwrite
        ' set, and failures are handled by the same Retry/Cancel loop used in uploadFF.
        If System.IO.File.Exists(My.Settings.ZIMOP_pfad & "\" & fileName) Then
            If MsgBox("Datei existiert bereits! Overwrite?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        Do
            Try
                My.Computer.FileSystem.CopyFile(sourfile, My.Settings.ZIMOP_pfad & "\" & fileName, True)
                Exit Do
            Catch ex As Exception
                Select Case MsgBox("sorry es ist ein Fehler aufgetreten" & ex.ToString, MsgBoxStyle.RetryCancel)
                    Case MsgBoxResult.Cancel
                        MsgBox("Die Datei " & sourfile & "wurde nicht hochgeladen es könnten Daten Inkonsistenzen auftreten!", MsgBoxStyle.Critical)
                        Exit Do
                End Select
            End Try
        Loop
    End Sub
    '##############################################
    ': Datenbank vergleich mittels internet
    Enum DBAnzeigeState
        NotDone
        IsRunning
        Finish
        Fail
    End Enum
    ''' <summary>
    ''' Reads the state from the singleton, so GetInstance must have been called first, or a
    ''' NullReferenceException follows.
    ''' </summary>
    Public Shared ReadOnly Property getDBState() As DBAnzeigeState
        Get
            Return myDBMannagerInctance.DBState_
        End Get
    End Property
    Private Downloadpath As String
    ''' <summary>
    ''' Starts the sync: the state is set to IsRunning and bwXML downloads the XML files. When bwXML
    ''' finishes, startreadfromxml loads them and bwSW downloads the software files, and
    ''' DownloadFertig finally sets Finish or Fail.
    ''' </summary>
    Public Sub DBAbgleich(ByVal path As String)
        DBState_ = DBAnzeigeState.IsRunning
        Downloadpath = path
        Try
            ' RunWorkerAsync throws while the worker is still busy, so a second sync started
            ' during a running one is reported as Fail.
            bwXML.RunWorkerAsync()
        Catch ex As Exception
            DBState_ = DBAnzeigeState.Fail
        End Try
    End Sub
    Private DBState_ As DBAnzeigeState
    Private WithEvents bwXML As New ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Runs on the worker thread. The ping is tried first so that an unreachable server fails
    ''' quickly. Any download error sets Fail, and startreadfromxml checks that state before going
    ''' on.
    ''' </summary>
    Private Sub downloadXML() Handles bwXML.DoWork
        Dim SWVersionXML As String = "\SWVersion.xml"
        Dim BeschreibungsXML As String = "\Beschreibung.xml"
        Dim ProduktTypXML As String = "\ProduktTyp.xml"
        Dim talrotoURL As String = "http://" & My.Settings.UpdateServer & "/update/"
        Dim can_ping As Boolean = False

        Try ' um es mit einem ping.. sollte die *Seite mal offline sein funktioniert es trotzdem..
            can_ping = My.Computer.Network.Ping(My.Settings.UpdateServer)
        Catch ex As Exception
            can_ping = False
        End Try

        If can_ping Then
            Try
                'überschreiben ist immer ok =) 
                My.Computer.Network.DownloadFile(talrotoURL & SWVersionXML, Downloadpath & SWVersionXML, "", "", False, 100000, True)
                My.Computer.Network.DownloadFile(talrotoURL & BeschreibungsXML, Downloadpath & BeschreibungsXML, "", "", False, 100000, True)
                My.Computer.Network.DownloadFile(talrotoURL & ProduktTypXML, Downloadpath & ProduktTypXML, "", "", False, 100000, True)
            Catch ex As Exception
                MsgBox(ex.ToString)
                DBState_ = DBAnzeigeState.Fail
            End Try
        Else
            MsgBox("konnte " & My.Settings.UpdateServer & " leider nicht erreichen!", MsgBoxStyle.Critical)
            DBState_ = DBAnzeigeState.Fail
        End If
    End Sub
    Private Sub startreadfromxml() Handles bwXML.RunWorkerCompleted
        ' A failed download stops the sync here, so the state stays Fail and the cached tables are
        ' not touched.
        If DBState_ = DBAnzeigeState.Fail Then Exit Sub
        Me.readDataFromXML(Downloadpath)
        downloadSW()
    End Sub
    ''' <summary>
    ''' ProduktTyp has to be read before SWVersionsClearUP runs, because that step looks up the
    ''' product ID in ProduktTyp. The clearing happens before Beschreibung is loaded.
    ''' </summary>
    Public Sub readDataFromXML(ByVal path As String)
        Me.SWVersion.Clear()
        Me.Beschreibung.Clear()
        Me.ProduktTyp.Clear()
        Me.ProduktTyp.ReadXml(path & "\ProduktTyp.xml")
        Me.SWVersion.ReadXml(path & "\SWVersion.xml")
        SWVersionsClearUP()
        Me.Beschreibung.ReadXml(path & "\Beschreibung.xml")
    End Sub
    'entfernt alle SW Version die nicht aktuell sind..
    Private Sub SWVersionsClearUP()
        ' Only rows of the product named ZIRC are reduced. getProduktID throws if that name is
        ' missing. Example: ZIRC rows dated 1.3, 5.3 and 5.3 give NewestDate 5.3, so the 1.3 row
        ' is removed and both 5.3 rows stay. Other products' rows are left alone.
        Dim RCID As Integer = Me.getProduktID("ZIRC")
        Dim NewestDate As Date
        For Each x As ZIMOSWDBDataSet.SWVersionRow In Me.SWVersion
            If x.ProduktID = RCID AndAlso x.Datum > NewestDate Then NewestDate = x.Datum
        Next

        ' Rows are first collected and removed afterwards, because removing rows while enumerating
        ' the table would break the enumeration.
        Dim RowList As New Microsoft.VisualBasic.Collection
        For rowIndex As Integer = 0 To SWVersion.Count - 1
            Dim row As ZIMOSWDBDataSet.SWVersionRow = SWVersion.Item(rowIndex)
            If row.ProduktID = RCID AndAlso row.Datum <> NewestDate Then
                RowList.Add(row)
            End If
        Next

        For Each z As ZIMOSWDBDataSet.SWVersionRow In RowList
            SWVersion.RemoveSWVersionRow(z)
        Next
    End Sub

    Private WithEvents bwSW As New ComponentModel.BackgroundWorker
    Private swDatatabel As ZIMOSWDBDataSet.SWVersionDataTable = New ZIMOSWDBDataSet.SWVersionDataTable
    Private Sub downloadSW()
        ' This assigns a reference, so the worker goes through the same SWVersion table that
        ' readDataFromXML just filled.
        swDatatabel = Me.SWVersion
        bwSW.RunWorkerAsync()
    End Sub
    Private Sub DownloadSW_bw() Handles bwSW.DoWork
        ' A file is downloaded only when it is not already in the download folder. Rows whose
        ' FileLink points outside that folder are skipped. An exception ends the loop and reaches
        ' DownloadFertig as e.Error.
        For Each row As ZIMOSWDBDataSet.SWVersionRow In swDatatabel
            Dim localFile As String = Downloadpath & "\" & row.FileLink
            If Not IsInDownloadFolder(localFile) Then Continue For
            If Not System.IO.File.Exists(localFile) Then
                My.Computer.Network.DownloadFile("http://" & My.Settings.UpdateServer & "/update/" & row.FileLink, localFile, _
                                "", "", False, 100000, True)
            End If
        Next
    End Sub
    Private Function IsInDownloadFolder(ByVal localFile As String) As Boolean
        Dim sep As String = System.IO.Path.DirectorySeparatorChar.ToString
        ' GetFullPath resolves .. and similar parts, and the trailing separator is enforced.
        ' Example: with base C:\dl\, the path C:\dl\..\x.bin resolves to C:\x.bin and is rejected,
        ' and C:\dl2\x.bin is also rejected because it does not start with C:\dl\.
        Dim baseFolder As String = System.IO.Path.GetFullPath(Downloadpath & "\")
        If Not baseFolder.EndsWith(sep) Then baseFolder &= sep
        Dim fullPath As String = System.IO.Path.GetFullPath(localFile)
        Return fullPath.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase)
    End Function
    Private Sub DownloadFertig(ByVal sender As Object, ByVal e As ComponentModel.RunWorkerCompletedEventArgs) Handles bwSW.RunWorkerCompleted
        ' This is the last step of the sync: Finish unless the software download worker ended with
        ' an exception.
        Me.DBState_ = DBAnzeigeState.Finish
        If e.Error IsNot Nothing Then Me.DBState_ = DBAnzeigeState.Fail
    End Sub

End Class
