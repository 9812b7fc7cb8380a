' Supplies a fixed table that maps each rating identifier to the alternative identifiers that may
' stand in for it. The constants name both the keys and their substitutes, and the one shared
' function assembles them into a dictionary.
Option Strict On
Option Explicit On

Namespace Reporting

    ''' <summary>
    ''' Class holds all Substitutes for the reports
    ''' </summary>
    Public NotInheritable Class ReportIdentifierSubstitutes
        Public Const RATING_BPS As String = "RatingBPs"
        Public Const RATING_BP_CHAR As String = "RatingBPChar"
        Public Const RATING_BP_PIC As String = "RatingBPPic"
        Public Const RATING_GPS As String = "RatingGPs"
        Public Const RATING_GP_CHAR As String = "RatingGPChar"
        Public Const RATING_GP_PIC As String = "RatingGPPic"
        Public Const RATING_PAS As String = "ratingPercentPractice"
        Public Const RATING_PA_CHAR As String = "ratingPercentChar"
        Public Const RATING_PA_VAL As String = "ratingPercentValue"
        Public Const RATING_PA_PIC As String = "ratingPAPic"

        ''' <summary>
        ''' The private constructor means no instance can be created; everything is reached through
        ''' the constants and the shared function.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Builds a new dictionary on every call, so a caller may change the result without
        ''' affecting other callers. Example: the RATING_PAS key maps to three entries in order:
        ''' char, value, pic. The default comparer is case-sensitive, so a lookup must match
        ''' "RatingBPs" exactly.
        ''' </summary>
        Public Shared Function getRatingIdentifierSubstitutes() As Dictionary(Of String, List(Of String))

            Dim substituteList As New Dictionary(Of String, List(Of String))
            Dim substituteListBP As New List(Of String)
            Dim substituteListGP As New List(Of String)
            Dim substituteListPA As New List(Of String)

            '' Building Substitutes for BPs in ActualList
            substituteListBP.Add(RATING_BP_CHAR)
            substituteListBP.Add(RATING_BP_PIC)
            substituteList.Add(RATING_BPS, substituteListBP)


            '' Building Substitutes for GPs in ActualList
            substituteListGP.Add(RATING_GP_CHAR)
            substituteListGP.Add(RATING_GP_PIC)
            substituteList.Add(RATING_GPS, substituteListGP)

            '' Building Substitutes for PAs in ActualList
            substituteListPA.Add(RATING_PA_CHAR)
            substituteListPA.Add(RATING_PA_VAL)
            substituteListPA.Add(RATING_PA_PIC)
            substituteList.Add(RATING_PAS, substituteListPA)

            Return substituteList
        End Function
    End Class
End Namespace
