Imports System.Drawing

Public Class detailView

    Private sc As ScreenPainter

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub detailView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New Point(2, 40)
    End Sub

    Private Sub detailView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Any mouse button closes the window.
        Me.Close()
    End Sub

    Private Sub detailView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Each paint draws through its own Graphics.
        sc = New ScreenPainter(e.Graphics, gData.detailAnzeige)
        sc.ZeichneBackground()
        sc.ZeichneIcons()
        sc.ZeichneInfos()
    End Sub

End Class
