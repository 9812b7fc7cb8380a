Namespace Global.Torrelio.Activation

    ''' <summary>
    ''' The licensed features of the running tool. Every flag starts off and initFeatures turns them
    ''' all off again; only the rights of a valid activation (MainWindowModule.doTheActivation) switch
    ''' single flags on. Without any of them the tool runs as its demo version.
    ''' </summary>
    Public NotInheritable Class ActivationFeatures

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Set once the licence has been looked at, whatever the outcome.
        ''' </summary>
        Public Shared Property ActivationChecked As Boolean

        Public Shared Property FeatureGenerateHTMLReport As Boolean
        Public Shared Property FeatureGenerateWordReport As Boolean
        Public Shared Property FeatureReportCustomWordTemplates As Boolean
        Public Shared Property FeatureGeneratePowerPointReport As Boolean
        Public Shared Property FeatureReportCustomPowerPointTemplates As Boolean
        Public Shared Property FeatureCanSaveFiles As Boolean
        Public Shared Property FeatureCanSaveFilesWithPassword As Boolean
        Public Shared Property FeatureCanUseBoilerPlatesDocList As Boolean
        Public Shared Property FeatureCanMergeFiles As Boolean
        Public Shared Property FeatureViewAllProcesses As Boolean
        Public Shared Property FeatureRuleChecking As Boolean
        Public Shared Property FeatureCanEditProcessSelection As Boolean
        Public Shared Property FeatureCanEditRatings As Boolean
        Public Shared Property FeatureHasSynEdit As Boolean
        Public Shared Property FeatureHasSynEval As Boolean

        ''' <summary>
        ''' Turns every feature off, before the rights of an activation are applied.
        ''' </summary>
        Public Shared Sub initFeatures()
            FeatureGenerateHTMLReport = False
            FeatureGenerateWordReport = False
            FeatureReportCustomWordTemplates = False
            FeatureGeneratePowerPointReport = False
            FeatureReportCustomPowerPointTemplates = False
            FeatureCanSaveFiles = False
            FeatureCanSaveFilesWithPassword = False
            FeatureCanUseBoilerPlatesDocList = False
            FeatureCanMergeFiles = False
            FeatureViewAllProcesses = False
            FeatureRuleChecking = False
            FeatureCanEditProcessSelection = False
            FeatureCanEditRatings = False
            FeatureHasSynEdit = False
            FeatureHasSynEval = False
        End Sub

        ''' <summary>
        ''' True while no feature is licensed, i.e. without a valid activation.
        ''' </summary>
        Public Shared Function isDemoVersion() As Boolean
            Return Not (FeatureGenerateHTMLReport OrElse FeatureGenerateWordReport OrElse FeatureReportCustomWordTemplates _
                OrElse FeatureGeneratePowerPointReport OrElse FeatureReportCustomPowerPointTemplates OrElse FeatureCanSaveFiles _
                OrElse FeatureCanSaveFilesWithPassword OrElse FeatureCanUseBoilerPlatesDocList OrElse FeatureCanMergeFiles _
                OrElse FeatureViewAllProcesses OrElse FeatureRuleChecking OrElse FeatureCanEditProcessSelection _
                OrElse FeatureCanEditRatings OrElse FeatureHasSynEdit OrElse FeatureHasSynEval)
        End Function

    End Class

End Namespace
