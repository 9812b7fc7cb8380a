Namespace Reporting

  ''' <summary>
  ''' Fixed name lists, built on first use. Each call returns the same shared list, so caller
  ''' changes persist for all later callers.
  ''' </summary>
  Public NotInheritable Class ReportStdTemplatesHacks

    Private Shared pFixTextList As List(Of String)
    Private Shared pApplicableComboList As List(Of String)

    ''' <summary>
    ''' The private constructor stops the class from being instantiated, so its lists are reached
    ''' only through the shared functions.
    ''' </summary>
    Private Sub New()
      ' Empty
    End Sub

    ''' <summary>
    ''' The list is rebuilt only while the field is Nothing, so a caller that clears it leaves it
    ''' empty for later callers rather than refilled.
    ''' </summary>
    Public Shared Function getFixTextHacks() As List(Of String)
      If IsNothing(pFixTextList) Then
        pFixTextList = New List(Of String)
        pFixTextList.Add("CaptionStrenghts")
        pFixTextList.Add("CaptionWeakness")
        pFixTextList.Add("CaptionDirectArtifacts")
        pFixTextList.Add("CaptionIndirectArtifacts")
        pFixTextList.Add("CaptionStrengthsNotes")
        pFixTextList.Add("CaptionWeaknessesNotes")
        pFixTextList.Add("CaptionRecommendationsNotes")
      End If
      Return pFixTextList
    End Function

    ''' <summary>
    ''' This uses the same lazy build as getFixTextHacks and yields four combo names in the order
    ''' added.
    ''' </summary>
    Public Shared Function getApplicableComboList() As List(Of String)
      If IsNothing(pApplicableComboList) Then
        pApplicableComboList = New List(Of String)
        pApplicableComboList.Add("ProcessDirectArtifactsCombo")
        pApplicableComboList.Add("ProcessIndirectArtifactsCombo")
        pApplicableComboList.Add("GGDirectArtifactsCombo")
        pApplicableComboList.Add("GGIndirectArtifactsCombo")
      End If
      Return pApplicableComboList
    End Function

  End Class

End Namespace
