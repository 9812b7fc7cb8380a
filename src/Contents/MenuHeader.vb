Imports System.Drawing
Imports Torrelio.QuestTool.Constants

Namespace Contents
Public Class MenuHeader

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = New Font("Microsoft Sans Serif", 8.25)

        ' Any failure loading the image is swallowed, so the header still shows without it.
        Try
            Dim imgHeader As Image = Nothing

            imgHeader = ImageNameConstants.getImage("header_options.jpg")
            Me.picBoxHeader.Image = imgHeader
            ' The box resizes to the loaded image.
            Me.picBoxHeader.SizeMode = PictureBoxSizeMode.AutoSize
        Catch ex As Exception
        End Try

    End Sub

End Class
End Namespace
