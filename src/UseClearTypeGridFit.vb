Imports System.Drawing.Text

''' <summary>
''' Switches the given Graphics to ClearType grid-fit text rendering when constructed and keeps the
''' previous hint in _old.
''' </summary>
Friend Class UseClearTypeGridFit
    Implements IDisposable

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' Dient zur Erkennung redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        ' The flag is set on every call, so repeated Dispose calls only set it again.
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private _g As Graphics
    Private _old As TextRenderingHint

    Public Sub New(ByVal g As Graphics)
        _g = g
        ' The current hint is read before the change, so _old holds the hint the caller had.
        _old = _g.TextRenderingHint
        _g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
    End Sub

End Class
