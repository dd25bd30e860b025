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
        ' Paint draws through this painter, so it has to exist before the first Paint; Load runs
        ' before the form is first shown.
        Me.Location = New Point(2, 40)
        sc = New ScreenPainter(Me.CreateGraphics, gData.detailAnzeige)
    End Sub

    Private Sub detailView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Any mouse button closes the window.
        Me.Close()
    End Sub

    Private Sub detailView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        sc.ZeichneBackground()
        sc.ZeichneIcons()
        sc.ZeichneInfos()
    End Sub

End Class
