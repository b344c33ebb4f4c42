' Modal dialog that edits one Building. On load it copies the building's index into the
' NumericUpDown and its fill color into mColor. The preview shows the selected tile tinted by that
' color and is repainted whenever either value changes. The values are written back to the
' building only in ButtonOK_Click, so until then the building keeps its old index and color.
Option Explicit On
Option Strict On
Partial Public Class BuildingProperties

    Public Sub New(ByVal building As Building)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mBuilding = building

    End Sub

    Private mBuilding As Building

    Private mColor As Color

    Private mTiles As Bitmap

    Private Sub BuildingProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mTiles = Tile.mTileMapView.LoadBitmap("square_BuildingTiles.png")

        NumericUpDownIndex.Minimum = 0
        ' The range 0 to MAX_INDEX - 1 (0 to 31) covers the 4 by 8 grid that the preview slices
        ' from the tile sheet.
        NumericUpDownIndex.Maximum = CDec(Building.MAX_INDEX - 1)

        Dim index As Integer
        index = mBuilding.Index
        ' A stored index outside the range is clamped, because setting Value outside Minimum to
        ' Maximum would throw.
        If CDec(index) < NumericUpDownIndex.Minimum Then
            index = CInt(NumericUpDownIndex.Minimum)
        End If
        If CDec(index) > NumericUpDownIndex.Maximum Then
            index = CInt(NumericUpDownIndex.Maximum)
        End If
        NumericUpDownIndex.Value = CDec(index)

        mColor = mBuilding.FillColor
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' CByte cannot overflow here because the control caps the value at 31.
        mBuilding.Index = CByte(NumericUpDownIndex.Value)
        mBuilding.FillColor = mColor
    End Sub

    Private Sub Color_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelColor.DoubleClick, ButtonColor.Click
        Dim cd As New ColorDialog

        cd.Color = mColor

        If cd.ShowDialog() = DialogResult.OK Then
            mColor = cd.Color
            ' Both panels draw from mColor, so both must repaint.
            PanelColor.Invalidate()
            PanelPreview.Invalidate()
        End If
        cd.Dispose()

    End Sub

    Private Sub PanelPreview_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelPreview.Paint

        Using b As New SolidBrush(PanelPreview.BackColor)
            e.Graphics.FillRectangle(b, e.ClipRectangle)
        End Using

        Dim index As Integer
        Dim tw, th As Integer
        ' The sheet is split into 4 columns and 8 rows, so a 128 by 256 image gives 32 by 32
        ' tiles, and index 6 starts at (64, 32).
        tw = CInt(mTiles.Width / 4)
        th = CInt(mTiles.Height / 8)
        Dim srcx, srcy As Integer

        index = CInt(Me.NumericUpDownIndex.Value)
        srcx = (index Mod 4) * tw
        srcy = (index \ 4) * th

        With e.Graphics
            Dim destRec As New Rectangle(0, 0, Me.PanelPreview.Width, Me.PanelPreview.Height)

            Dim m As New Imaging.ColorMatrix()
            ' Scaling each channel by the chosen component over 255 tints the tile: white leaves
            ' it unchanged, and pure red keeps only the red channel. Alpha and the homogeneous
            ' term stay at 1.
            m.Matrix00 = CSng(mColor.R / 255)
            m.Matrix11 = CSng(mColor.G / 255)
            m.Matrix22 = CSng(mColor.B / 255)
            m.Matrix33 = 1
            m.Matrix44 = 1
            Dim imgAttr As New Imaging.ImageAttributes()
            imgAttr.SetColorMatrix(m)

            .DrawImage(mTiles, destRec, srcx, srcy, tw, th, GraphicsUnit.Pixel, imgAttr)
            imgAttr.Dispose()
        End With
    End Sub

    Private Sub NumericUpDownIndex_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownIndex.ValueChanged
        ' The preview's source tile depends on the index, so it must repaint.
        PanelPreview.Invalidate()

    End Sub

    Private Sub PanelColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelColor.Paint
        Using b As New SolidBrush(mColor)
            e.Graphics.FillRectangle(b, e.ClipRectangle)
        End Using
    End Sub

End Class
