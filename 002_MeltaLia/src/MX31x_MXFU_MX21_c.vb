' Runs a step-by-step transfer of firmware or language text to an MX21, MXFU, MX31 or MX31ZL
' device, one reply at a time. datenbereitstellen_Fahrpult unpacks a zipped Intel HEX file into
' the row table UpdateArray, and datenbereitstellen_Fahrpult_sprachen turns a zipped .mxt text
' file into the byte stream spr_arr. The caller starts a job with Update or SprachenLaden, then
' passes each received frame to WeiterMachen. WeiterMachen stores the frame in letzterFrame and
' calls back into the running job according to state. Each call returns the frames to send next,
' while anstoßen and per-object static locals carry the handshake step between calls.
Imports System.Threading
Imports LorroLia.FileHandling
Imports MeltaLia.Device_c.DeviceType

Public Class MX31x_MXFU_MX21_c

    Inherits Device_c
    ''' <summary>
    ''' Result of one step: data holds the frames to send in the order they were added, delay is a
    ''' wait in milliseconds that only SprachenLaden sets, Fertig marks the last step of a job and
    ''' ErrorFlag a job that could not start or go on.
    ''' </summary>
    Public Structure FahrpultUpdateRückgabe
        Dim data As Collection
        Dim delay As Integer
        Dim Fertig As Boolean
        Dim ErrorFlag As Boolean
    End Structure
    ''' <summary>
    ''' Tells WeiterMachen which job gets the next reply. A new object starts in Update, the first
    ''' member, so with anstoßen at 1 such a call tries to start an update with an empty file name
    ''' and comes back with ErrorFlag set.
    ''' </summary>
    Private Enum State_e
        Update
        Reanimieren
        SprachenLaden
        NoCurrentProcess
    End Enum

    ''' <summary>
    ''' Start address taken from the HEX file's type-5 record; Update copies it into its static
    ''' startAdresse at each start.
    ''' </summary>
    Dim Device_Data_Start As Int32
    ''' <summary>
    ''' Holds the value of the last type-4 record read from the HEX file.
    ''' </summary>
    Dim Data_Segment As Int32
    ''' <summary>
    ''' Reads True only while anstoßen is 3. Setting True arms a reanimation for the next Update
    ''' call; setting False puts anstoßen back to 1, so the next Update call begins a fresh normal
    ''' update even if a transfer was running.
    ''' </summary>
    Public Property NextUpdateIsReanimieren() As Boolean
        Get
            If anstoßen = 3 Then Return True Else Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then anstoßen = 3 Else anstoßen = 1
        End Set
    End Property


    Dim anstoßen As Single = 1  ' 1 = Nein, 2 = Update Starten, 3 = Reanimieren starten
    Dim DateiStr As String
    ''' <summary>
    ''' Last frame received, stored by WeiterMachen; the step code of Update and SprachenLaden reads
    ''' its length and bytes, so it must be set before those calls go past their start branch.
    ''' </summary>
    Dim letzterFrame As Byte() = Nothing
    Dim state As State_e

#Region "SprachenVar"
    ''' <summary>
    ''' Lookup from each byte of the encoded language text to the byte sent to the device; filled by
    ''' ini in the constructor.
    ''' </summary>
    Dim strTranslate(255) As Byte
    ''' <summary>
    ''' Encoded language records, one after another; starts empty, is rebuilt by each language load
    ''' and is then read eight bytes at a time by sprachDatenSchreiben.
    ''' </summary>
    Friend spr_arr(-1) As Byte
#End Region
#Region "FahrpultClass"

    ''' <summary>
    ''' ini runs first so strTranslate is filled before any language load. The device type picks the
    ''' prefix that the HEX file name must start with and the ID sent in the start frame; MX31 and
    ''' MX31ZL share the "mx31" prefix but send IDs 35 and 36, and that ID also picks the range
    ''' frame in Update.
    ''' </summary>
    Sub New(data As daten_s)
        ini()
        myCanNum = data.CanNr
        mySW_hauprNr = data.SW_hauptNr
        mySW_nebenNr = data.SW_unterNr
        mySwemp = data.SW_emp

        Select Case data.typ
            Case DeviceType.MX21
                DateiStr = "mx21"
                mygeräteID = 33
                myTyp = MX21
            Case DeviceType.MXFU
                DateiStr = "mxfu"
                mygeräteID = 34
                myTyp = MXFU
            Case DeviceType.MX31
                DateiStr = "mx31"
                mygeräteID = 35
                myTyp = MX31
            Case DeviceType.MX31ZL
                DateiStr = "mx31"
                mygeräteID = 36
                myTyp = MX31ZL
        End Select
    End Sub
    ''' <summary>
    ''' The frame is stored first, then the job named by state builds the answer; both update states
    ''' call Update with an empty name because once anstoßen is 2 the name is not read. When a job
    ''' reports Fertig, state returns to NoCurrentProcess, where a call only logs the empty result
    ''' and returns it with data left Nothing.
    ''' </summary>
    Function WeiterMachen(lastFrame As Byte()) As FahrpultUpdateRückgabe
        letzterFrame = lastFrame
        Dim rück As New FahrpultUpdateRückgabe
        Select Case state
            Case State_e.Update
                rück = Update("")
            Case State_e.Reanimieren
                rück = Update("")
            Case State_e.SprachenLaden
                rück = SprachenLaden()
            Case State_e.NoCurrentProcess
                Log_c.writeALog(rück)
            Case Else
                'Halt Stopp
                rück.ErrorFlag = True
        End Select
        If rück.Fertig Then state = State_e.NoCurrentProcess
        Return rück

    End Function

    ''' <summary>
    ''' With anstoßen 1 or 3 it loads the HEX file, resets datenschreiben and the static step values
    ''' and returns the opening frames; with anstoßen 2 it checks letzterFrame against the reply
    ''' expected for schritt and builds the next frame. The static locals belong to the object and
    ''' keep their values between calls, so one object runs one transfer at a time.
    ''' </summary>
    Public Overloads Function Update(ByVal FWFile As String) As FahrpultUpdateRückgabe
        Dim rück As New FahrpultUpdateRückgabe
        rück.data = New Collection
        rück.Fertig = False
        Static canNr As Byte = 0
        Static ModCanAus As Boolean = False
        Static startAdresse As Long
        Static erstesPaket As Boolean
        Static seite As Integer
        Static datensatzZaehler As Integer
        Static schritt As Integer
        Static ack As Byte
        ' One-byte placeholder holding a zero; any branch that leaves it unchanged still has it
        ' queued at the end once ModCanAus is set.
        Dim sendeframe() As Byte = New Byte(0) {}
        ' On a normal start, the first frame names the device by myCanNum and device ID, and the
        ' placeholder is queued after it.
        If (anstoßen = 1) Then
            state = State_e.Update
            ' A file that can't be read (missing, for another device, a bad line) starts nothing.
            If datenbereitstellen_Fahrpult(FWFile) = False Then
                rück.ErrorFlag = True
                Return rück
            End If
            ' Switches to running before the first reply comes back, so the next call goes to the
            ' step code.
            anstoßen = 2
            ' Resets the row pointer, the half-frame stage and the total row count inside
            ' datenschreiben; that count is taken here, before the four lines are subtracted
            ' below, so progress is measured against the full line count.
            datenschreiben(True)
            momFortschritt = 0
            startAdresse = Device_Data_Start
            erstesPaket = True
            seite = 0
            ' The line count includes every line read, the end record among them, so it is larger
            ' than the number of data rows in UpdateArray.
            UpdateArrayZeilenAnzahl = UpdateArrayZeilenAnzahl - 4 'Die Letzten 0 wären hier im Weg 
            ModCanAus = True

            datensatzZaehler = 0
            schritt = 1
            canNr = myCanNum
            Threading.Thread.Sleep(100)
            rück.data.Add(New Byte() {&H10, &HF, &H1, &H0, &H2, canNr, mygeräteID}) 'Update_Start'
            Threading.Thread.Sleep(20)
        ElseIf (anstoßen = 3) Then
            state = State_e.Reanimieren
            If datenbereitstellen_Fahrpult(FWFile) = False Then
                rück.ErrorFlag = True
                Return rück
            End If
            anstoßen = 2
            datenschreiben(True)
            momFortschritt = 0
            startAdresse = Device_Data_Start
            erstesPaket = True
            seite = 0
            UpdateArrayZeilenAnzahl = UpdateArrayZeilenAnzahl - 4 'Die Letzten 0 wären hier im Weg 

            ModCanAus = True

            datensatzZaehler = 0
            schritt = 1
            Threading.Thread.Sleep(100)
            rück.data.Add(New Byte() {&H10, &HF, &H40})  'Reanimieren
            Threading.Thread.Sleep(20)
            sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H1, 255}
        ElseIf (anstoßen = 2) Then
            ' Each case waits for one kind of reply; a reply that does not match leaves schritt as
            ' it is, so the same case runs again on the next frame.
            Select Case schritt
                Case 1
                    ' Until byte 5 of the reply is 2, the call returns data as Nothing, so nothing
                    ' is sent.
                    If (letzterFrame(5) = &H2) Then
                        sendeframe = New Byte() {&H10, &HF, &H1, &H0, &HA2, &H2, &H0}
                        schritt = schritt + 1
                    Else
                        rück.data = Nothing
                        rück.Fertig = False
                        Return rück
                    End If
                Case 2
                    ' Echoes byte 6 of the seven-byte reply with bit 6 cleared and every other bit
                    ' kept. For &HC5 the steps give 69, then 5, then 133, which is &H85; &H45
                    ' gives 5, and &H85 stays &H85.
                    If (letzterFrame.Length = 7) Then
                        ack = letzterFrame(6)
                        If ack >= 128 Then
                            ack -= 128
                            If (ack >= 64) Then
                                ack -= 64
                                ack += 128
                            Else
                                ack += 128
                            End If
                        ElseIf ack >= 64 Then
                            ack -= 64
                        End If
                        sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H83, &H2, &H0, ack}
                        schritt = schritt + 1
                    Else
                        Return rück
                    End If
                Case 3
                    ' Waits for a seven-byte reply with &H81 in byte 5, then sends the range frame
                    ' for the device ID set in the constructor.
                    If letzterFrame.Length = 7 And letzterFrame(5) = &H81 Then
                        If mygeräteID = 36 Then 'mx31zl zwei Bytes zu viel 
                            sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H0, &H0, &H20, &H0, &H2, &HFF, &HFF}
                        ElseIf mygeräteID = 35 Then
                            sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H0, &H0, &H20, &H0, &H2, &H0, &H0}
                        ElseIf mygeräteID = 34 Then
                            sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H0, &H0, &H20, &H0, &H2, &HFF, &HFF}
                        Else
                            ' No range is known for this device (MX21): the transfer stops here.
                            rück.ErrorFlag = True
                            Return rück
                        End If
                        schritt = schritt + 1
                    Else
                        ' When the reply does not match, sendeframe stays the one-byte placeholder,
                        ' and that is still queued below.
                        Threading.Thread.Sleep(1)
                    End If
                Case 4
                    ' A six-byte reply with 0 and 32 in bytes 4 and 5 asks for the first data
                    ' frame; any other six-byte reply returns with an empty frame list and no
                    ' change.
                    If letzterFrame.Length = 6 Then
                        If letzterFrame(4) = 0 And letzterFrame(5) = 32 Then
                            sendeframe = datenschreiben()
                        Else : Return rück
                        End If
                    End If
                    ' Each seven-byte 0, 65, 2 reply acknowledges one frame and gets the next half
                    ' row from datenschreiben; datensatzZaehler counts these acknowledgements.
                    If letzterFrame.Length = 7 AndAlso (letzterFrame(4) = 0 And letzterFrame(5) = 65 And letzterFrame(6) = 2) Then 'Datensatz wurde transportiert
                        datensatzZaehler += 1
                        If (datensatzZaehler > 15358) Then 'Mit Stellen<7000 Diverse: System.IO.IOException beim Test(Arduino piept)
                            Threading.Thread.Sleep(1)
                        End If
                        sendeframe = datenschreiben() 'Kann wohl effektiver werden...
                    End If
                    ' The 0, 65, 0 reply ends the transfer. Two closing frames are queued and
                    ' Fertig is set. anstoßen goes back to 1 for the next job, and both
                    ' UpdateFertig_ and the log are told.
                    If letzterFrame.Length = 7 AndAlso (letzterFrame(4) = 0 And letzterFrame(5) = 65 And letzterFrame(6) = 0) Then 'Flash Ende anweisung
                        sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H83, &H2, &H0, &HFF}
                        rück.data.Add(sendeframe)
                        sendeframe = New Byte() {&H10, &HF, &H0, &H0, &H82, &H3, &H0}
                        rück.Fertig = True
                        anstoßen = 1
                        UpdateFertig_()
                        Log_c.writeProtokoll("Update wurde erfolgreich Fertiggestellt")
                    End If
            End Select
        End If
        ' ModCanAus is set at each start and never cleared, so from then on every step queues
        ' sendeframe, the placeholder included.
        If ModCanAus Then
            Threading.Thread.Sleep(10)
            rück.data.Add(sendeframe)
        Else
            schritt = schritt - 1
        End If
        Return rück
    End Function


#Region "Datenpaket senden"
    ''' <summary>
    ''' Returns the next 13-byte data frame: a five-byte header and eight bytes of the current
    ''' UpdateArray row. Stage 1 sends columns 0 to 7, and stage 2 sends columns 8 to 15 and then
    ''' moves to the next row, so each row takes two frames and column 16 is never sent. Rows are
    ''' read from index 1 because the HEX loader fills from row 1. A call with ReNew True only
    ''' resets row, stage and total count and returns Nothing.
    ''' </summary>
    Friend Function datenschreiben(Optional ByVal ReNew As Boolean = False) As Byte()


        Dim Ausgang() As Byte
        ' The static initializer runs only on the first call; the ReNew call at each start reloads
        ' it.
        Static ZeilenAnzahl As ULong = UpdateArrayZeilenAnzahl

        Static position As Integer
        Static Stufe As Short = 1
        If ReNew Then
            position = 0
            Stufe = 1
            ZeilenAnzahl = UpdateArrayZeilenAnzahl
            Return Nothing
        End If
        ' Percent done from rows already sent: with ZeilenAnzahl 200 and position 50 the result is
        ' 50 / 2 = 25.
        momFortschritt = CInt(position / (ZeilenAnzahl / 100))
        Dim i As Byte
        If Stufe = 1 Then
            Ausgang = New Byte() {&H10, &HF, &H1, &H0, &H48}
            For i = 0 To 7
                ReDim Preserve Ausgang(i + 5)
                Ausgang(i + 5) = UpdateArray(position + 1, i)
            Next
            Stufe = 2
        Else
            Ausgang = New Byte() {&H10, &HF, &H1, &H0, &H48}
            For i = 8 To 15
                ReDim Preserve Ausgang(i - 3)
                Ausgang(i - 3) = UpdateArray(position + 1, i)
            Next
            ' Counts down the shared line total once per finished row; the static ZeilenAnzahl
            ' used for progress does not change.
            UpdateArrayZeilenAnzahl -= 1
            Stufe = 1
            position += 1
        End If
        Return Ausgang


    End Function

#End Region



#Region "Datenbereitstellung"
    ''' <summary>
    ''' Fills UpdateArray from a zipped HEX file and returns True when the end record is reached;
    ''' "non" and an empty name return False at once. The zip is copied into FWtemp under its last
    ''' 18 characters unless a file of that name is there already, and the original is unpacked to a
    ''' path built from FWtemp and that name without ".zip". Data records fill UpdateArray from row
    ''' 1, and UpdateArrayZeilenAnzahl counts the lines read.
    ''' </summary>
    Function datenbereitstellen_Fahrpult(ByVal FW_name As String)
        UpdateArrayZeilenAnzahl = 0
        clearFWtemp()
        Dim Zeilenzähler As ULong = 0
        If FW_name = "non" Then
            Log_c.writeALog("Not Implemented")
            Return False
        ElseIf FW_name = "" Then
            Return False
        End If
        Dim FahrpultFW As String
        ' A path with a drive letter, such as C:\fw\x.zip, is used as given; any other name is
        ' taken relative to FWDir.
        If FW_name Like "?:\*" Then
            FahrpultFW = FW_name
        Else
            FahrpultFW = FWDir & "\" & FW_name

        End If

        Dim DateiOriginal As String                         ' Speicherort
        Dim DateiTemp As String                             ' Speicherort
        Dim DateiNeu As String = ""                         ' Speicherort
        ' Mid is 1-based, so starting at Length-17 with 18 characters takes the last 18 characters
        ' of the path.
        DateiOriginal = Mid(FahrpultFW, FahrpultFW.Length - 17, 18)                  ' Name der Datei theoretisch kann man auch Segmente auswerten

        DateiTemp = FWtemp & "\" & DateiOriginal


        ' ================================================Vorbereitung============================================================

        If Not My.Computer.FileSystem.FileExists(DateiTemp) Then
            ' A failed copy is logged and shown, and the method goes on to unpack from the
            ' original path.
            Try
                My.Computer.FileSystem.CopyFile(FahrpultFW, DateiTemp, True)
            Catch ex As Exception
                Log_c.writeProtokoll("File not Found" & FahrpultFW.ToString)
                MsgBox(FahrpultFW.ToString & "Not Found", 16)
            End Try
            DateiNeu = FWtemp
        Else

            DateiNeu = FWtemp

        End If
        DateiNeu &= DateiOriginal.Replace(".zip", "")           ' hinzufügen
        ExtractZipFile(FahrpultFW, DateiNeu)     ' Entpacken
        Dim HexName As String = ""

        ' Dir returns only the first match, so a folder with several .hex files uses whichever one
        ' Dir lists first.
        HexName = Dir(DateiNeu & "\*.hex")         ' Suchen nach .hex Datei      

        ' A file whose name does not start with the constructor's prefix, for example an mxfu file
        ' while DateiStr is mx31, returns False before UpdateArray is touched.
        If Mid(HexName, 1, 4) <> DateiStr Then
            Return False                                                           ' Abbrechen da Falsche Datei
        End If

        ' 20001 rows of 17 columns, all set to &HFF first, so any row or column that no record
        ' fills is sent as &HFF.
        ReDim UpdateArray(20000, 16)
        ' Initialzieren des Arrays um Programmierfehler bei nicht ordnungsgemäßem Hexfile zu minimieren.
        For i As Integer = 0 To 20000
            For Ix As Byte = 0 To 16
                UpdateArray(i, Ix) = &HFF
            Next
        Next
        Dim sr As New IO.StreamReader((DateiNeu & "\" & HexName))
        Dim Zeile As String
        Dim ArrayNr As Integer = 1



        Dim Zeichenposition As Long
        Dim l As Long
        Dim ob As Byte

        Dim Schreibadresse As Long
        Dim Endadresse As Long
        ' Every line must start with a colon; the first line that does not shows a message, closes
        ' the reader and returns False.
        Do
            Zeile = sr.ReadLine()
            If (Zeile.StartsWith(":") = False) Then
                MsgBox("file tot")
                sr.Close()
                Return False
            End If
            UpdateArrayZeilenAnzahl = UpdateArrayZeilenAnzahl + 1       ' Berechnung der Größe der Updatedatei
            ' The end record stops the loop after it has been counted.
            If (Zeile = ":00000001FF") Then
                Exit Do
            End If

            ' Characters 8 and 9 hold the record type; type 4 sets Data_Segment from the next four
            ' hex digits and resets Endadresse.
            If (Val("&h" & Mid(Zeile, 8, 2)) = 4) Then
                Data_Segment = Val("&h" & Mid(Zeile, 10, 4))
                Endadresse = 0

            End If

            If (Val("&h" & Mid(Zeile, 8, 2)) = 5) Then
                ' Type 5 gives the eight hex digits after the type as the start address.
                Device_Data_Start = Val("&h" & Mid(Zeile, 10, 8))

            End If
            '=====================Zeilen normal in Array kopieren ===========================
            If (Val("&h" & Mid(Zeile, 8, 2)) = 0) Then
                ob = Val("&h" & Mid(Zeile, 2, 2))
                l = Val("&h" & Mid(Zeile, 4, 4))
                ' Val gives a negative number for a four-digit hex value of 8000 or more, and
                ' adding 65536 brings it back: &HFFFF reads as -1, plus 65536 is 65535.
                If l < 0 Then
                    l = l + &HFFFFL + 1
                End If
                Zeichenposition = 10
                Dim t(20) As Byte
                For i As Byte = 0 To 16

                    Dim hinzu As Byte = Val("&h" & Mid(Zeile, Zeichenposition, 2))
                    UpdateArray(ArrayNr, i) = hinzu
                    t(i) = hinzu

                    Zeichenposition = Zeichenposition + 2


                    If (Zeile Like "*FDF79C*") Then
                        Threading.Thread.Sleep(1)
                    End If
                Next
                ArrayNr = ArrayNr + 1

                Dim tz As String = "&h" & Mid(Zeile, 4, 4)
                Schreibadresse = CLng(Val(tz))
                If Schreibadresse < 0 Then
                    Schreibadresse = Schreibadresse + &HFFFF + 1
                End If

                ' Endadresse moves to the end of any record that starts above it: a record at
                ' &H0100 with 16 bytes sets it to &H0110.
                If (Schreibadresse > Endadresse) Then
                    Endadresse = CLng(Schreibadresse + Val("&h" & Mid(Zeile, 2, 2)))
                End If

            End If
            ' Zeilenzähler counts every line except the end record; at 3585 lines the line total
            ' is set from it, and both equal 3585 at that point.
            Zeilenzähler += 1
            If (Zeilenzähler = 3585) Then
                Threading.Thread.Sleep(1)

                UpdateArrayZeilenAnzahl = CInt(Zeilenzähler)
            End If

        Loop Until Zeile Is Nothing
        sr.Close()
        Return True
    End Function

    ''' <summary>
    ''' Unpacks a zipped .mxt file into the zip's own folder and turns its lines into spr_arr,
    ''' dropping the first line. Each following record starts with two characters giving the length
    ''' len, then one more character, then the text. The text is padded or cut to len characters
    ''' ending in a zero and prefixed with one length character. It is then encoded with the system
    ''' default code page and passed through strTranslate.
    ''' </summary>
    Friend Function datenbereitstellen_Fahrpult_sprachen(ByVal pfad As String) As Boolean
        '=======================================================================================================================
        Dim Pfadtemp As String = IO.Path.GetDirectoryName(pfad)
        ExtractZipFile(pfad, Pfadtemp)     ' Entpacken
        Dim MXTName As String = Dir(Pfadtemp & "\*.mxt")

        'Sprache Einlesen
        'Reader öffnen
        Dim sr As New IO.StreamReader((Pfadtemp & "\" & MXTName), System.Text.Encoding.Default)

        Dim redline As String = sr.ReadLine

        ReDim spr_arr(-1)
        Dim Zeilencounter As Integer = 0
        Dim tempsrt As String = ""
        Do
            Zeilencounter += 1
            Dim strLength As Byte
            'only for security len darf nur selbe Sprache einlesen
            Dim len As Short
            ' When the two characters cannot be turned into a number, the catch closes the reader
            ' and the load ends with True and whatever spr_arr holds so far.
            Try
                Dim p As String = Convert.ToString(Chr(sr.Read()))
                p &= Convert.ToString(Chr(sr.Read()))
                len = p

            Catch

                sr.Close()
                Return True
            End Try

            strLength = sr.Read  ' Read the line
            redline = sr.ReadLine()

            Select Case redline.Trim(" "c)
                Case "" 'Falls es eine leere Zeile ist.
                    redline = redline.Trim(" "c)
                    ' Shorter text gets len - length - 1 filler characters before the closing
                    ' zero: len 10 and "Start" give 5 letters, 4 spaces and a zero, 10 in all.
                    ' Longer text keeps its first len - 1 characters plus the zero, and a blank
                    ' line is filled with zeros instead of spaces.
                    If redline.Length < len Then                 ' Auf die richtige Länge bringen
                        Dim add As Short = len - redline.Length
                        For i As Short = 0 To add - 2
                            redline &= Convert.ToString(Chr(0))
                        Next
                    Else
                        redline = redline.Remove(len - 1, redline.Length - len + 1)
                    End If
                    redline &= Convert.ToString(Chr(0))
                Case Else
                    If redline.Length < len Then                 ' Auf die richtige Länge bringen
                        Dim add As Short = len - redline.Length
                        For i As Short = 0 To add - 2
                            redline &= " "
                        Next
                    Else
                        redline = redline.Remove(len - 1, redline.Length - len + 1)
                    End If
                    redline &= Convert.ToString(Chr(0))
            End Select



            ' The result is len + 1 characters: one character whose code is len, then the padded
            ' text.
            redline = Convert.ToString(Chr(redline.Length)) & redline ' Im moment nicht nötig da Mx31Pult erwartet

            Dim bytearr As Byte() = System.Text.Encoding.Default.GetBytes(redline)
            For i As Integer = 0 To bytearr.Length - 1
                ' Only bytes above 127 are replaced, each by the value ini set for it.
                If bytearr(i) > 127 Then
                    bytearr(i) = strTranslate(bytearr(i))
                End If
            Next
            Dim x As Integer = spr_arr.Length
            ' New lines are appended after the lines this load has already read.
            ReDim Preserve spr_arr(spr_arr.Length + bytearr.Length - 1)
            Array.Copy(bytearr, 0, spr_arr, x, bytearr.Length)


        Loop Until redline = Nothing 'Hier bin ich beim Testen deutlich schneller

        sr.Close()
        Return True

    End Function

    ''' <summary>
    ''' Runs a language load like Update, but over spr_arr and with the stage kept in Stufe. With
    ''' anstoßen 1 it loads Spr_file and returns a one-zero-byte frame and the start frame with a 50
    ''' ms delay; later calls check letzterFrame. Sprpage, kept in the static Sprache at start,
    ''' picks which of eight address frames is sent. Every call sets state, so WeiterMachen keeps
    ''' routing replies here.
    ''' </summary>
    Friend Function SprachenLaden(Optional ByVal Spr_file As String = "", Optional ByVal Sprpage As Integer = 0) As FahrpultUpdateRückgabe
        state = State_e.SprachenLaden
        Dim rück As New FahrpultUpdateRückgabe
        rück.data = New Collection
        Static Stufe As Integer = 0
        Static Sprache As Integer = Sprpage
        Static Zeiger As Integer
        Static canAdresse As Byte

        Dim canNr As Int16


        Dim sendeframe() As Byte
        If (anstoßen = 1) Then
            ' A failed load sets ErrorFlag, yet the start frames are still returned and anstoßen
            ' still moves to 2.
            If datenbereitstellen_Fahrpult_sprachen(Spr_file) = False Then
                rück.ErrorFlag = True
            End If
            anstoßen = 2
            Sprache = Sprpage
            Stufe = 1
            Zeiger = 0
            canNr = myCanNum
            canAdresse = canNr

            rück.data.Add(New Byte() {0})
            sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H2, canAdresse, mygeräteID} 'Update_Start'
            rück.delay = 50
        Else
            ' A stage whose reply does not match leaves this one-zero-byte frame in place, and it
            ' is still queued at the end; stage 2 and the six-byte case in stage 4 return without
            ' it instead.
            sendeframe = New Byte() {0}
            Select Case Stufe
                Case 1
                    If (letzterFrame(5) = &H2) Then

                        sendeframe = New Byte() {&H10, &HF, &H1, &H0, &HA2, &H2, &H0}
                        rück.delay = 50
                        Stufe += 1

                    End If
                Case 2
                    ' Same bit-6 clearing as in Update: &HC5 becomes &H85.
                    If (letzterFrame.Length = 7) Then
                        Dim ack As Byte = letzterFrame(6)
                        If ack >= 128 Then
                            ack -= 128
                            If (ack >= 64) Then
                                ack -= 64
                                ack += 128
                            Else
                                ack += 128
                            End If
                        ElseIf ack >= 64 Then
                            ack -= 64
                        End If
                        sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H83, &H2, &H0, ack}
                        rück.delay = 50
                        Stufe += 1
                    Else
                        Return rück

                    End If
                Case 3
                    If (letzterFrame.Length = 7 And letzterFrame(5) = &H81) Then
                        ' Only pages 1 to 8 have a frame; any other Sprache leaves the
                        ' one-zero-byte frame and still moves on to stage 4.
                        Select Case Sprache
                            Case 1
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &H8, &H0, &H0, &H8, &H1D, &HB4}
                            Case 2
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &H8, &H80, &H0, &H8, &H9D, &HB4}
                            Case 3
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &H9, &H0, &H0, &H9, &H1D, &HB4}
                            Case 4
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &H9, &H80, &H0, &H9, &H9D, &HB4}
                            Case 5
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &HA, &H0, &H0, &HA, &H1D, &HB4}
                            Case 6
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &HA, &H80, &H0, &HA, &H9D, &HB4}
                            Case 7
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &HB, &H0, &H0, &HB, &H1D, &HB4}
                            Case 8
                                sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H27, &H1, &HB, &H80, &H0, &HB, &H9D, &HB4}
                        End Select
                        rück.delay = 50
                        Stufe += 1
                    Else
                        Threading.Thread.Sleep(1)

                    End If
                Case 4
                    rück.delay = 0 'Sieht einfacher aus als else
                    If (letzterFrame.Length = 6) Then
                        If (letzterFrame(4) = 0 And letzterFrame(5) = 32) Then
                            sendeframe = sprachDatenSchreiben(Zeiger)
                        Else
                            Thread.Sleep(1)
                            Return rück
                        End If
                    End If
                    ' Each 0, 65, 2 acknowledgement gets the next eight bytes;
                    ' sprachDatenSchreiben moves Zeiger on by reference.
                    If (letzterFrame.Length = 7 AndAlso (letzterFrame(4) = 0 And letzterFrame(5) = 65 And letzterFrame(6) = 2)) Then 'Datensatz wurde transportiert

                        sendeframe = sprachDatenSchreiben(Zeiger) 'Kann wohl effektiver werden...Tut es

                    End If


                    If letzterFrame.Length = 7 Then
                        ' The 0, 65, 0 reply ends the load with the same two closing frames as
                        ' Update and puts anstoßen back to 1.
                        If letzterFrame(4) = 0 And letzterFrame(5) = 65 And letzterFrame(6) = 0 Then 'Erfolgreich
                            Thread.Sleep(1)
                            sendeframe = New Byte() {&H10, &HF, &H1, &H0, &H83, &H2, &H0, &HFF}
                            rück.data.Add(sendeframe)
                            sendeframe = New Byte() {&H10, &HF, &H0, &H0, &H82, &H3, &H0}
                            rück.Fertig = True
                            anstoßen = 1
                        End If
                    End If
                Case Else
                    ' Any other Stufe stops in an attached debugger.
                    System.Diagnostics.Debugger.Break()
            End Select

        End If
        ' Progress is the share of spr_arr already sent: Zeiger 400 of 1600 bytes gives 400 / 16 =
        ' 25.
        momFortschritt = CInt(Zeiger / (spr_arr.Length / 100))
        Thread.Sleep(1)
        rück.data.Add(sendeframe)
        Return rück
    End Function
    ''' <summary>
    ''' Verschiebt sprachdatum immer um 8 Bytes
    ''' </summary>
    ''' <param name="Zeiger">Verschiebt um 8 Bytes</param>
    ''' <returns>Byteframe mit Sprachdaten</returns>
    Private Function sprachDatenSchreiben(ByRef Zeiger As Integer)
        ' Builds a 13-byte frame with the same five-byte header as the firmware frames and copies
        ' up to eight bytes from spr_arr at Zeiger, moving Zeiger past each byte copied. Past the
        ' end of spr_arr the index error is caught, the rest stays zero and Zeiger stops there:
        ' with 20 bytes and Zeiger 16, bytes 16 to 19 fill positions 5 to 8, Zeiger ends at 20 and
        ' positions 9 to 12 stay 0.
        Dim REK(12) As Byte
        REK(0) = &H10
        REK(1) = &HF
        REK(2) = &H1
        REK(3) = &H0
        REK(4) = &H48
        REK(5) = &H0
        REK(6) = &H0
        REK(7) = &H0
        REK(8) = &H0
        REK(9) = &H0
        REK(10) = &H0
        REK(11) = &H0
        REK(12) = &H0
        Try
            Dim p As Byte
            For i As Integer = 5 To 12
                p = Me.spr_arr(Zeiger)
                REK(i) = p
                Zeiger += 1
            Next
        Catch
            Thread.Sleep(1)
        End Try

        Return REK
    End Function
    ''' <summary>
    ''' Bytes 0 to 127 map to themselves, and 128 to 255 map to 63 unless an assignment below gives
    ''' them another value, for example 199 becomes 67 and 252 becomes 129. Where an index is set
    ''' twice, as 243 is, the later value holds.
    ''' </summary>
    Sub ini()
        For i As Integer = 0 To 127
            strTranslate(i) = i
        Next
        For i As Integer = 128 To 255
            strTranslate(i) = 63
        Next
        strTranslate(199) = 67
        strTranslate(252) = 129
        strTranslate(233) = 101
        strTranslate(226) = 97
        strTranslate(228) = 132
        strTranslate(224) = 97
        strTranslate(229) = 111
        strTranslate(231) = 99
        strTranslate(234) = 101
        strTranslate(235) = 101
        strTranslate(232) = 101
        strTranslate(239) = 105
        strTranslate(238) = 105
        strTranslate(236) = 105
        strTranslate(196) = 142
        strTranslate(197) = 79
        strTranslate(201) = 69
        strTranslate(230) = 132
        strTranslate(198) = 142
        strTranslate(244) = 111
        strTranslate(246) = 148
        strTranslate(243) = 111
        strTranslate(251) = 117
        strTranslate(249) = 117
        strTranslate(214) = 153
        strTranslate(220) = 154
        strTranslate(162) = 155
        strTranslate(163) = 156
        strTranslate(165) = 157
        strTranslate(131) = 159
        strTranslate(225) = 97
        strTranslate(237) = 105
        strTranslate(243) = 111
        strTranslate(250) = 117
        strTranslate(241) = 110
        strTranslate(209) = 78
        strTranslate(248) = 111
        strTranslate(216) = 79
    End Sub
#End Region

#End Region

End Class
