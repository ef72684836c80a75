''' <summary>
''' Singleton that forwards log text to delegates set by the host program, or to the console when
''' none are set.
''' </summary>
Public Class Log_c
    Public Delegate Sub delegatetype(ByVal MsgString As String)

    Private _LogDelegate As delegatetype
    Private _Protokolldelegate As delegatetype

    Private Shared myLoginstance As Log_c

    Private Shared ReadOnly Property GetInstance() As Log_c
        Get
            If myLoginstance Is Nothing Then
                myLoginstance = New Log_c()
            End If
            Return myLoginstance
        End Get
    End Property

    Public Structure DelegateStruct
        Public logdelegate As delegatetype
        Public Protokolldelegate As delegatetype
    End Structure

    ''' <summary>
    ''' Both delegates are replaced together, so a field left Nothing clears the earlier one.
    ''' </summary>
    Public Shared WriteOnly Property setDelegate() As DelegateStruct
        Set(ByVal value As DelegateStruct)
            GetInstance._LogDelegate = value.logdelegate
            GetInstance._Protokolldelegate = value.Protokolldelegate
        End Set
    End Property
    Private Sub New()

    End Sub

    ''' <summary>
    ''' zum Pro
    ''' </summary>
    ''' <param name="s">The String Nachricht die Ans Log File weitertereitet warden soll</param>
    ''' <remarks>für clientzwecke verbleib laufenden programms 
    ''' für Debug dient sofortige ausgabe an Console </remarks>
    Public Shared Sub writeALog(ByVal s As String)
        ' Without a log delegate the text goes to the console.
        If GetInstance._LogDelegate Is Nothing Then
            Console.WriteLine(s)
        Else
            GetInstance._LogDelegate(s)
        End If
    End Sub

    ''' <summary>
    ''' schreibt das Ergeniss eines updates ins Log file
    ''' </summary>
    ''' <param name="s">das Ergeniß des Updates von Mx31 und subs</param>
    ''' <remarks>für clientzwecke verbleib laufenden programms 
    ''' für Debug dient sofortige ausgabe an Console </remarks>
    Public Shared Sub writeALog(ByVal s As MX31x_MXFU_MX21_c.FahrpultUpdateRückgabe)
        ' Writes to the console only, whatever delegates are set. Any exception is swallowed.
        Try
            For Each value As Object In s.data
                Console.WriteLine("ByteToSend:" & value.ToString)
            Next
            Console.WriteLine("Delay:" & s.delay.ToString)
            Console.WriteLine("ErrorFlag" & s.ErrorFlag.ToString)
            Console.WriteLine("Fertg:" & s.Fertig.ToString)
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub writeAParameterToString(ByVal parameter1 As Object)
        writeSingelParameter(1, parameter1)

    End Sub
    Public Shared Sub writeAParameterToString(ByVal parameter1 As Object, ByVal parameter2 As Object)
        writeSingelParameter(1, parameter1)
        writeSingelParameter(2, parameter2)
    End Sub
    Public Shared Sub writeAParameterToString(ByVal parameter1 As Object, ByVal parameter2 As Object, ByVal parameter3 As Object)
        writeSingelParameter(1, parameter1)
        writeSingelParameter(2, parameter2)
        writeSingelParameter(3, parameter3)
    End Sub
    Private Shared Sub writeSingelParameter(ByVal nummer As Integer, ByRef p As Object)
        Try

            ' A Nothing p throws inside the Try, and nothing is logged.
            If GetInstance._LogDelegate Is Nothing Then
                Console.WriteLine(p.ToString)

            Else
                GetInstance._LogDelegate(p.ToString)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' zum Protocollieren von bevorstehenden Handlungen
    ''' </summary>
    ''' <param name="s">The String Nachricht die ans Log file weitergeleitet werde sol</param>
    ''' <remarks>für clientzwecke verbleib laufenden programms 
    ''' für debug dient sofourige ausgabe an Console></remarks>
    Public Shared Sub writeProtokoll(ByVal s As String)
        ' Text goes through writeALog first and then to the protocol delegate. Without delegates,
        ' the console shows it twice.
        Log_c.writeALog(s)
        If GetInstance._Protokolldelegate Is Nothing Then
            Console.WriteLine(s)

        Else
            GetInstance._Protokolldelegate(s)
        End If
    End Sub

End Class
