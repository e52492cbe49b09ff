''' <summary>
''' Apex (150,50), base corners (100,150) and (200,150): a triangle 100 wide and 100 high, centred
''' in the 300-pixel box.
''' </summary>
Public Class Form_GUI_ternaryDiagram
    ''' <summary>
    ''' At form load, adds a 300 by 200 picture box, gives it a bitmap of the same size and strokes
    ''' the triangle's three edges onto that bitmap in black.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myPictureBox As New PictureBox
        myPictureBox.Width = 300
        myPictureBox.Height = 200
        Me.Controls.Add(myPictureBox)
        ' The bitmap must be sized and attached before Graphics.FromImage, so the lines land in
        ' the image the box displays.
        myPictureBox.Image = New System.Drawing.Bitmap(myPictureBox.Width, myPictureBox.Height)
        Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(myPictureBox.Image)
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim x0 As Integer = 150
        Dim y0 As Integer = 50
        Dim x1 As Integer = 100
        Dim y1 As Integer = 150
        Dim x2 As Integer = 200
        Dim y2 As Integer = 150
        myGraphics.DrawLine(myPen, x0, y0, x1, y1)
        myGraphics.DrawLine(myPen, x0, y0, x2, y2)
        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
        ' The pen and graphics are disposed once drawing ends, but the bitmap stays in use by the
        ' box.
        myPen.Dispose()
        myGraphics.Dispose()
    End Sub
End Class
