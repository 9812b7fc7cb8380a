' Declares completion-callback delegates for the V3 activate and confirm calls, each taking a
' sender and its matching event args, plus an ActivationScope enum.
Imports Torrelio.QuestTool
Namespace Global.Torrelio.Activation

    <System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ActivateV3CompletedEventHandler(ByVal sender As Object, ByVal e As ActivateV3CompletedEventArgs)

    ''' <summary>
    ''' The explicit values keep CurrentUser 0, LocalMachine 1 and None 2 stable even if the members
    ''' are reordered.
    ''' </summary>
    Public Enum ActivationScope
        CurrentUser = 0
        LocalMachine = 1
        None = 2
    End Enum

    <System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ConfirmV3CompletedEventHandler(ByVal sender As Object, ByVal e As ConfirmV3CompletedEventArgs)

End Namespace
