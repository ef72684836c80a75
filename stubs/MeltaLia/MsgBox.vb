' Stand-in for one member of the Visual Basic runtime, compiled into MeltaLia: under Mono, MsgBox
' shows a managed form and leaves a WindowsFormsSynchronizationContext on a thread that had none
' (Windows' message box is native and leaves none). A BackgroundWorker started later on that
' thread posts its completion there, where nothing pumps it. This MsgBox shows the runtime's box
' and gives the thread back the context it had, as on Windows.
Friend Module MsgBoxOhneKontext

    Function MsgBox(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = Nothing) As MsgBoxResult
        Dim kontext As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Try
            Return Interaction.MsgBox(Prompt, Buttons, Title)
        Finally
            Threading.SynchronizationContext.SetSynchronizationContext(kontext)
        End Try
    End Function

End Module
