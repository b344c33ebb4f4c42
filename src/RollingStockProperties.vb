' Edits a rolling stock's fill color in a dialog by working on a copy. Load copies the stock's
' FillColor into mColor; the color button or a double-click on the panel picks a new one and
' repaints the panel. Only the OK click writes mColor back to the stock.
Partial Public Class RollingStockProperties

    Public Sub New(ByVal stock As RollingStock)
        MyBase.New()
        InitializeComponent()
        ' This must be set here, because the Load handler reads mStock.FillColor when the form is
        ' shown.
        mStock = stock
    End Sub

    Private mStock As RollingStock
    Dim mColor As Color

    Private Sub Color_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonColor.Click, PanelColor.DoubleClick
        Dim ColorSelector As ColorDialog
        ColorSelector = New ColorDialog
        ColorSelector.Color = mColor
        If ColorSelector.ShowDialog = DialogResult.OK Then
            mColor = ColorSelector.Color
            ' This repaints the panel so it shows the newly chosen color.
            PanelColor.Invalidate()
        End If
        ColorSelector.Dispose()
    End Sub

    Private Sub RollingStockProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mColor = mStock.FillColor
    End Sub

    Private Sub PanelColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelColor.Paint
        Using b As New SolidBrush(mColor)
            e.Graphics.FillRectangle(b, e.ClipRectangle)
        End Using
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        mStock.FillColor = mColor
    End Sub
End Class
