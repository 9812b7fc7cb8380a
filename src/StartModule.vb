' Entry point that enables visual styles, then runs the main window's message loop. Any exception
' escaping that loop becomes a logged error and a message box before the program ends.
Imports Torrelio.QuestTool.Logging
Imports log4net

Module StartModule
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.DoEvents()
        Logger.log(GetType(StartModule)).Debug("First entry point in Start Module")
        Try
            Logger.log(GetType(StartModule)).Info("Starting main Application in release mode ...")
            Application.Run(My.Forms.MainWindow)
            Logger.log(GetType(StartModule)).Info("Main Application in release finished.")
        Catch ex As Exception
            Logger.log(GetType(StartModule)).Error("General Error catched in StartModule. ", ex)
            MessageBox.Show("There was a general error. The tool will close immediately. Reason: " & ex.Message,
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The closing log call has its own Try with an empty Catch, so a logging failure at
        ' shutdown cannot raise a new error after the main handling has run.
        Try
            Logger.log(GetType(StartModule)).Info("################## APPLICATION: " & My.Application.Info.AssemblyName & " finished. ##################")
        Catch ex As Exception
        End Try
    End Sub

End Module
