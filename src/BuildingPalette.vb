' Tool window for picking a building tile from a grid four cells wide with 32-pixel cells. The
' chosen cell number is kept in mIndex, which clicks set, painting highlights and callers read
' through GetBuildingIndex.
Option Explicit On
Option Strict On
Partial Public Class BuildingPalette

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private mIndex As Integer = 0

    Private Sub BuildingPalette_Closing(ByVal sender As Object, ByVal e As  _
            System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close and hiding instead keeps the form and its current selection for the
        ' next time it is shown.
        e.Cancel = True
        Me.Hide()
    End Sub

    Public Function GetBuildingIndex() As Integer
        Dim i As Integer
        i = mIndex
        If CheckBoxRandomBuilding.Checked Then
            ' The caller still gets the index chosen before this call; the new random pick, 0 to
            ' 15, is only returned on the next call.
            mIndex = CInt(Int(16 * Rnd()))
            PictureBox1.Invalidate()
        End If
        Return i
    End Function

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim l, t, w, h As Integer
        l = (mIndex Mod 4) * 32
        t = (mIndex \ 4) * 32
        w = 31
        h = 31
        Using b As New System.Drawing.SolidBrush(Color.FromArgb(127, 0, 255, 0))
            e.Graphics.FillRectangle(b, l, t, w, h)
        End Using
        e.Graphics.DrawRectangle(Pens.Black, l, t, w, h)
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Row times four plus column, so a click at (70, 40) gives 1 * 4 + 2 = 6.
        mIndex = CInt(e.Y \ 32) * 4 + CInt(e.X \ 32)
        PictureBox1.Invalidate()
    End Sub
End Class
