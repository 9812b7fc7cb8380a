''' <summary>
''' Saves and restores which node rows of a C1FlexGrid are expanded, as one "1" (expanded) or "0"
''' (collapsed) per node row in row order, appended to retv; a saved string restores correctly only
''' onto a grid whose node rows come in the same order.
''' </summary>
Public Module ReportTreeStates
    Public Function saveNodeState(tn As C1.Win.C1FlexGrid.C1FlexGrid, Optional retv As String = "") As String
        Dim result As String = retv

        Try
            If Not (tn Is Nothing) Then
                For Each cfgRow As C1.Win.C1FlexGrid.Row In tn.Rows
                    If cfgRow.IsNode Then
                        If (cfgRow.Node.Expanded) Then
                            ' Saving also overwrites each node's Key with 1 or 0.
                            cfgRow.Node.Key = 1
                            result += "1"
                        Else
                            cfgRow.Node.Key = 0
                            result += "0"
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        Return result
    End Function

    Public Sub loadNodeState(ByRef tn As C1.Win.C1FlexGrid.C1FlexGrid, state As String)

        Try
            If (state IsNot Nothing) And (tn IsNot Nothing) And (state <> "") Then
                Dim states() As Char = state.ToCharArray
                Dim cnt As Integer = 0
                For Each cfgRow As C1.Win.C1FlexGrid.Row In tn.Rows
                    If cfgRow.IsNode Then
                        ' A state shorter than the node count throws when read past its end, and
                        ' the empty Catch stops the loop there, leaving later nodes unchanged; any
                        ' character other than "1" collapses the node.
                        If states(cnt) = "1" Then
                            cfgRow.Node.Expanded = True
                        Else
                            cfgRow.Node.Expanded = False
                        End If
                        cnt += 1
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
