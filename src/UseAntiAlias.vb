''' <summary>
''' Switches the given Graphics to anti-aliased smoothing when constructed and keeps the previous
''' mode in _old.
''' </summary>
Friend Class UseAntiAlias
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
    Private _old As Drawing2D.SmoothingMode

    Public Sub New(ByVal g As Graphics)
        _g = g
        ' The current mode is read before the change, so _old holds the mode the caller had.
        _old = _g.SmoothingMode
        _g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    End Sub

End Class
