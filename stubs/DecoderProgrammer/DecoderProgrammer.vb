' Stand-in for a decoder programmer (an MX31ZL base or an MXDecup) with a decoder behind it, written
' from what the back end sends and checks. It talks on standard input and output, which socat joins
' to a pty that the back end opens as /dev/ttyUSB0, and learns RTS from the line shim
' (stubs/serial/ptyshim.c) through the FIFO given with --lines, the same path as PTY_LINES:
'
'   socat pty,raw,echo=0,link=/dev/ttyUSB0 EXEC:"mono DecoderProgrammer.exe ARGS"
'
' ARGS: --programmer zl|decup (an MX31ZL answers "DECUP_EIN" CR with "OK" CR; an MXDecup sends a
'       byte when RTS rises) --lines FIFO --out FOLDER
'       --type N (the decoder's type byte; none: no decoder) --cv N=V (repeatable; CV8 is 145)
'       --block 32|64 (data bytes per firmware packet)
' The decoder answers Read_EE bit by bit, takes a firmware block after its own start byte, a sound
' load (erase, pages) and CV writes. RTS going low resets it, as a decoder without power would.
' What it holds is kept in FOLDER: ee.bin (EE bytes, CV n at n - 1), flash.bin (the sound flash)
' and firmware.bin (the data bytes of the firmware packets it took, in order). An empty file
' "bereit" there says that it has started.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

Module DecoderProgrammer

    Const GESETZT As Byte = &H1C
    Const NOCHMAL As Byte = &H48

    <DllImport("libc", SetLastError:=True)>
    Private Function mkfifo(ByVal pfad As String, ByVal modus As Integer) As Integer
    End Function

    Private ReadOnly ausgabe As Stream = Console.OpenStandardOutput()
    Private ReadOnly eingabe As Stream = Console.OpenStandardInput()
    Private ReadOnly sperre As New Object
    Private mxDecup As Boolean = False
    Private typ As Integer = -1
    Private blockGroesse As Integer = 32
    Private ordner As String = "."
    Private ReadOnly ee(1023) As Byte
    Private ReadOnly flash As New List(Of Byte)

    ' The command in progress and the bytes it has taken so far; Nothing when idle.
    Private befehl As List(Of Byte)
    Private firmware As Boolean
    Private bitWert As Integer, bitNummer As Integer = 8
    Private text As String

    Sub Main(ByVal args As String())
        Dim lines As String = Nothing
        ee(7) = 145
        For i As Integer = 0 To args.Length - 1
            Select Case args(i)
                Case "--programmer" : mxDecup = args(i + 1) = "decup"
                Case "--lines" : lines = args(i + 1)
                Case "--out" : ordner = args(i + 1)
                Case "--type" : typ = CInt(args(i + 1))
                Case "--block" : blockGroesse = CInt(args(i + 1))
                Case "--cv"
                    Dim cv As String() = args(i + 1).Split("="c)
                    ee(CInt(cv(0)) - 1) = CByte(cv(1))
            End Select
        Next
        Directory.CreateDirectory(ordner)
        File.Delete(Path.Combine(ordner, "firmware.bin"))
        Sichere()
        If lines IsNot Nothing Then
            File.Delete(lines)
            mkfifo(lines, &H1B6)
            Dim leser As New Thread(Sub() LeseLeitungen(lines)) With {.IsBackground = True}
            leser.Start()
        End If
        File.WriteAllBytes(Path.Combine(ordner, "bereit"), New Byte() {})
        Do
            Dim b As Integer = eingabe.ReadByte()
            If b < 0 Then Exit Do
            SyncLock sperre
                Verarbeite(CByte(b))
            End SyncLock
        Loop
    End Sub

    Private Sub Sende(ByVal b As Byte)
        ausgabe.WriteByte(b)
        ausgabe.Flush()
    End Sub

    Private Sub Sichere()
        File.WriteAllBytes(Path.Combine(ordner, "ee.bin"), ee)
        File.WriteAllBytes(Path.Combine(ordner, "flash.bin"), flash.ToArray())
    End Sub

    ''' <summary>
    ''' RTS and DTR changes from the line shim: RTS low resets the decoder; a rising RTS makes an
    ''' MXDecup send one byte.
    ''' </summary>
    Private Sub LeseLeitungen(ByVal pfad As String)
        Using r As New StreamReader(New FileStream(pfad, FileMode.Open, FileAccess.ReadWrite))
            Do
                Dim zeile As String = r.ReadLine()
                If zeile Is Nothing Then Exit Do
                SyncLock sperre
                    If zeile = "RTS 0" Then
                        befehl = Nothing
                        bitNummer = 8
                    ElseIf zeile = "RTS 1" AndAlso mxDecup Then
                        Sende(&H55)
                    End If
                End SyncLock
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' Answers one bit of the value being read, &amp;H1C for a set bit.
    ''' </summary>
    Private Sub SendeBit()
        Sende(If(((bitWert >> bitNummer) And 1) = 1, GESETZT, CByte(0)))
        bitNummer += 1
    End Sub

    Private Sub Verarbeite(ByVal b As Byte)
        If text IsNot Nothing Then
            ' Text for the programmer, up to CR.
            If b = 13 Then
                If text = "DECUP_EIN" AndAlso Not mxDecup Then
                    Sende(AscW("O"c))
                    Sende(AscW("K"c))
                    Sende(13)
                End If
                text = Nothing
            Else
                text &= ChrW(b)
            End If
            Return
        End If
        If befehl Is Nothing Then
            Select Case b
                Case AscW("D"c) : text = "D"
                Case 1, 2, 3
                    befehl = New List(Of Byte) From {b}
                    firmware = False
                Case 4
                    If typ >= 0 Then
                        bitWert = typ
                        bitNummer = 0
                        Thread.Sleep(5)
                        SendeBit()
                    End If
                Case 255
                    If bitNummer < 8 Then SendeBit()
                Case Else
                    If typ >= 0 AndAlso b = typ Then
                        befehl = New List(Of Byte)
                        firmware = True
                        Sende(GESETZT)
                    End If
            End Select
            Return
        End If
        befehl.Add(b)
        If firmware Then
            Firmwareschritt()
        Else
            Befehlsschritt()
        End If
    End Sub

    ''' <summary>
    ''' After the start byte: the block count, &amp;H55, &amp;HAA, then packets of counter, data and
    ''' the XOR of both.
    ''' </summary>
    Private Sub Firmwareschritt()
        If befehl.Count <= 3 Then
            Sende(GESETZT)
        ElseIf befehl.Count = 3 + blockGroesse + 2 Then
            Dim paket As List(Of Byte) = befehl.GetRange(3, blockGroesse + 2)
            befehl.RemoveRange(3, blockGroesse + 2)
            Dim pruef As Byte = 0
            For Each x As Byte In paket.Take(blockGroesse + 1)
                pruef = pruef Xor x
            Next
            If pruef = paket(blockGroesse + 1) Then
                Using fw As New FileStream(Path.Combine(ordner, "firmware.bin"), FileMode.Append)
                    fw.Write(paket.ToArray(), 1, blockGroesse)
                End Using
                Sende(GESETZT)
            Else
                Sende(NOCHMAL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 1, AdrHi, AdrLo: read an EE byte; 2, &amp;HAA, AdrHi, AdrLo, value: write one; 3, &amp;H55,
    ''' &amp;HFF, &amp;HFF: erase the flash; 3, &amp;H55, hi, lo, 256 bytes and their XOR: write a page.
    ''' </summary>
    Private Sub Befehlsschritt()
        Dim n As Integer = befehl.Count
        Select Case befehl(0)
            Case 1
                If n = 3 Then
                    If typ >= 0 Then
                        bitWert = ee((befehl(1) * 256 + befehl(2)) And 1023)
                        bitNummer = 0
                        Thread.Sleep(5)
                        SendeBit()
                    End If
                    befehl = Nothing
                End If
            Case 2
                If n = 5 Then
                    ee((befehl(2) * 256 + befehl(3)) And 1023) = befehl(4)
                    befehl = Nothing
                    Sichere()
                    Sende(GESETZT)
                End If
            Case 3
                If n = 4 AndAlso befehl(2) = &HFF AndAlso befehl(3) = &HFF Then
                    flash.Clear()
                    befehl = Nothing
                    Sichere()
                    Sende(GESETZT)
                ElseIf n = 4 + 257 Then
                    Dim seite As Byte() = befehl.GetRange(4, 256).ToArray()
                    Dim pruef As Byte = 0
                    For Each x As Byte In seite
                        pruef = pruef Xor x
                    Next
                    Dim start As Integer = (befehl(2) * 256 + befehl(3)) * 256
                    If pruef = befehl(260) Then
                        Do While flash.Count < start + 256
                            flash.Add(&HFF)
                        Loop
                        For i As Integer = 0 To 255
                            flash(start + i) = seite(i)
                        Next
                        Sichere()
                        Sende(GESETZT)
                    End If
                    befehl = Nothing
                End If
        End Select
    End Sub

End Module
