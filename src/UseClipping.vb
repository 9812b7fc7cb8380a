''' <summary>
''' Narrows the clip of a Graphics to the overlap of its current clip with a path or a region. The
''' prior clip is kept in _old.
''' </summary>
Friend Class UseClipping
    Implements IDisposable

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' Dient zur Erkennung redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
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
    Private _old As Region

    Public Sub New(ByVal g As Graphics, ByVal path As Drawing2D.GraphicsPath)
        _g = g
        _old = g.Clip

        ' The intersection is made on a clone, so _old keeps the clip as it was.
        Dim newRegion As Region = _old.Clone
        ' The clip can only shrink here. If the path lies outside the current clip, nothing can be
        ' drawn.
        newRegion.Intersect(path)
        _g.Clip = newRegion
    End Sub

    ''' <summary>
    ''' Same as the path overload, but intersects with a region.
    ''' </summary>
    Public Sub New(ByVal g As Graphics, ByVal region As Region)
        _g = g
        _old = g.Clip

        Dim newRegion As Region = _old.Clone
        newRegion.Intersect(region)
        _g.Clip = newRegion
    End Sub

End Class
