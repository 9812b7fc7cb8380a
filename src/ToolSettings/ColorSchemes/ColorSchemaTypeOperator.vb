' Converts between the tool's scheme types and the ribbon library's VisualStyle in both
' directions, with Windows and Windows7 serving as each other's partner and as the fallback.
Namespace ToolSettings.ColorSchemes

    Public NotInheritable Class ColorSchemaTypeOperator

        Public Shared Function ToC1VisualStyle(colorSchemaType As ColorSchemaTypes) As C1.Win.C1Ribbon.VisualStyle

            ' Any scheme type without its own case, Windows included, gives Windows7.
            Dim c1VisualStyle As C1.Win.C1Ribbon.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Windows7

            Select Case colorSchemaType
                Case ColorSchemaTypes.Blue
                    c1VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Blue
                Case ColorSchemaTypes.Silver
                    c1VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Silver
                Case ColorSchemaTypes.Black
                    c1VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Black
                Case ColorSchemaTypes.Custom
                    c1VisualStyle = C1.Win.C1Ribbon.VisualStyle.Custom
                Case Else
                    c1VisualStyle = C1.Win.C1Ribbon.VisualStyle.Windows7
            End Select

            Return c1VisualStyle

        End Function

        ''' <summary>
        ''' Round trips hold for the five scheme types, but other VisualStyle values collapse to
        ''' Windows, so Windows-to-style-to-type returns Windows while an unlisted style cannot be
        ''' recovered.
        ''' </summary>
        Public Shared Function FromC1VisualStyle(visualStyle As C1.Win.C1Ribbon.VisualStyle) As ColorSchemaTypes

            Dim colorSchemaType As ColorSchemaTypes = ColorSchemaTypes.Windows

            Select Case visualStyle
                Case C1.Win.C1Ribbon.VisualStyle.Office2010Blue
                    colorSchemaType = ColorSchemaTypes.Blue
                Case C1.Win.C1Ribbon.VisualStyle.Office2010Silver
                    colorSchemaType = ColorSchemaTypes.Silver
                Case C1.Win.C1Ribbon.VisualStyle.Office2010Black
                    colorSchemaType = ColorSchemaTypes.Black
                Case C1.Win.C1Ribbon.VisualStyle.Custom
                    colorSchemaType = ColorSchemaTypes.Custom
                Case Else
                    colorSchemaType = ColorSchemaTypes.Windows
            End Select

            Return colorSchemaType

        End Function

    End Class

End Namespace
