' Holds the application's data folder paths, the serial connection settings and the shared helpers
' for saving settings and logging traffic. One instance is kept in a shared field, which both the
' constructor and GetInstance fill, and the shared path properties read through it. sichereDaten
' writes the connection fields into ZIRC.xml inside the data folder. sniff appends a timestamped
' hex dump of a byte buffer to a log file when the sniff setting is on, using BytesToHex for the
' formatting.
Imports System.Text
Imports System.Xml
Public Class DataPool_c
    ''' <summary>
    ''' Set by every constructor call, so the most recently created instance is the one the shared
    ''' properties and GetInstance return.
    ''' </summary>
    Private Shared myDBClassInctance As DataPool_c

    ''' <summary>
    ''' Reads through the shared instance, so it throws if no instance has been created yet through
    ''' New or GetInstance.
    ''' </summary>
    Public ReadOnly Shared Property getDataDir() As String
        Get
            getDataDir = myDBClassInctance.DataDir_
        End Get
    End Property
    Public ReadOnly Shared Property getFWDir() As String
        Get
            getFWDir = myDBClassInctance.FWDir_
        End Get
    End Property
    Public ReadOnly Shared Property getHelpDir() As String
        Get
            getHelpDir = myDBClassInctance.HelpDir_
        End Get
    End Property

    ''' <summary>
    ''' Creates an instance lazily on first access, and otherwise returns whichever instance the
    ''' constructor last stored.
    ''' </summary>
    Public Shared ReadOnly Property GetInstance() As DataPool_c
        Get
            If myDBClassInctance Is Nothing Then
                myDBClassInctance = New DataPool_c
            End If
            Return myDBClassInctance
        End Get
    End Property

    ''' <summary>
    ''' Field initializers run in declaration order, so DataDir_ is already set when FWDir_ and
    ''' HelpDir_ are built from it.
    ''' </summary>
    Private DataDir_ As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Talroto\Zirc"

    Private FWDir_ As String = DataDir_ & "\FWdir"

    Private HelpDir_ As String = DataDir_ & "\HELPdir"

    Private XmlWriter As XmlTextWriter
    Private xmlr As Xml.XmlReader


    Friend comport As String
    Friend comspeed As Integer
    Friend handschake As IO.Ports.Handshake

    Sub New()
        myDBClassInctance = Me
    End Sub

    ''' <summary>
    ''' Overwrites ZIRC.xml in UTF-16 with the current port, speed and handshake, and fixed user
    ''' values. The enum and integer are turned into their numeric text when written.
    ''' </summary>
    Sub sichereDaten()

        Dim datapath As String
        Dim enc As Encoding


        enc = New UnicodeEncoding
        ' The shared path is read from the stored instance, which is not necessarily Me.
        datapath = Me.getDataDir & "\ZIRC.xml"
        XmlWriter = New XmlTextWriter(datapath, enc)

        With XmlWriter

            .Formatting = Formatting.Indented
            .Indentation = 4

            .WriteStartDocument()

            .WriteStartElement("ZIRC_Daten")

            .WriteStartElement("Verbindungsdaten")
            .WriteAttributeString("ComPort", comport)
            .WriteAttributeString("ComSpeed", comspeed)
            .WriteAttributeString("Handshake", handschake)
            .WriteEndElement() 'Verbindungsdaten

            .WriteComment("Handshake 0 entspricht None      2 entspricht RequestToSend")
            .WriteStartElement("Benutzer")
            .WriteAttributeString("Name", "User")
            .WriteAttributeString("Passwort", "none")
            .WriteAttributeString("Rechte", "normal")
            .WriteEndElement() 'Benutzer


            .WriteEndElement() 'ZIRC_Daten
            .Close()

        End With


    End Sub

    ''' <summary>
    ''' Any exception, such as a missing folder, is swallowed, so logging never interrupts the
    ''' caller. With nur_hexfile, no direction prefix is written.
    ''' </summary>
    Sub sniff(bb As Byte(), in_out As in_out_e, Optional ByVal file As String = "\sniff.txt")
        Try

            If My.Settings.sniff = True Then


                Dim sw As IO.StreamWriter
                sw = IO.File.AppendText(Me.getDataDir & file)

                sw.WriteLine(Now)
                If in_out = in_out_e.lesen Then
                    sw.Write("Read  ")
                ElseIf in_out = in_out_e.schreiben Then
                    sw.Write("Write ")
                End If
                sw.Write(BytesToHex(bb))
                'In der Folgezeile wird ein Zeilenumbruch geschrieben
                sw.WriteLine()
                sw.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each byte becomes two uppercase hex digits followed by a space, so {10, 255} gives "0A FF "
    ''' with a trailing space, and an empty array gives "".
    ''' </summary>
    Function BytesToHex(bytes As Byte()) As String
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(bytes.Length)
        For i As Integer = 0 To bytes.Length - 1
            sb.Append(bytes(i).ToString("X2") & " ")
        Next

        Return sb.ToString()
    End Function

    Public Delegate Sub Neustartdelegatetype(ByVal installerPfad As String, ByVal newVersion As String)
    Public delNeustart As Neustartdelegatetype
    Public Delegate Sub delegatetype()
    Public Enum in_out_e
        schreiben
        lesen
        nur_hexfile

    End Enum

End Class
