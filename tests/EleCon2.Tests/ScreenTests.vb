Public Class ScreenTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>The first element of field f in the sample.</summary>
    Private Function ElementOf(ByVal f As Integer) As Integer
        Return Enumerable.Range(1, Nelem).First(Function(e) NNfield(e) = f)
    End Function

    <Fact>
    Public Sub StartReadsTheMeshAndOpensTheResultScreen()
        Dim result = OpenSample()
        Assert.NotNull(result)
        Assert.Null(Opened(Of ELPos1)())
        Assert.Contains("サンプルモデル", result.Label2.Text)
        Assert.Equal(24, Nelem)
    End Sub

    <Fact>
    Public Sub ColourMapFillsEachFieldWithItsOwnColour()
        Dim bmp = Paint(OpenSample())
        Dim colours As New List(Of Color)
        Dim x, y As Single
        For f = 1 To 3
            Centre(ElementOf(f), x, y)
            colours.Add(ColourAt(bmp, x, y))
        Next f
        Assert.Equal(3, colours.Select(Function(c) c.ToArgb()).Distinct().Count())
        Assert.DoesNotContain(Color.White.ToArgb(), colours.Select(Function(c) c.ToArgb()))
    End Sub

    ''' <summary>Black pixels on a short row across the vertical line x at height y.</summary>
    Private Function BlackAcross(ByVal bmp As Bitmap, ByVal x As Single, ByVal y As Single) As Integer
        XYCalc(x, y)
        Return Enumerable.Range(CInt(x) - 5, 11).Count(Function(px) bmp.GetPixel(px, CInt(y)).ToArgb() = Color.Black.ToArgb())
    End Function

    <Fact>
    Public Sub OutlineThickensFieldBoundariesOnly()
        ' In the sample, x = 2 divides fields 1 and 2, and x = 1 lies inside field 1.
        Dim plain = Paint(OpenSample(outline:=False))
        Dim boundary0 = BlackAcross(plain, 2, 1.5F), inner0 = BlackAcross(plain, 1, 1.5F)
        CloseAll()
        Dim lined = Paint(OpenSample(outline:=True))
        Assert.Equal(1, Koutline)
        Assert.True(BlackAcross(lined, 2, 1.5F) > boundary0)
        Assert.Equal(inner0, BlackAcross(lined, 1, 1.5F))
    End Sub

    ''' <summary>A drag from (x1, y1) to (x2, y2) in model units, as MouseUp turns it into a zoom.</summary>
    Private Sub Drag(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        XYCalc(x1, y1)
        XYCalc(x2, y2)
        Xmouse(1) = x1 : Ymouse(1) = y1 : Xmouse(2) = x2 : Ymouse(2) = y2
        MouseCalc()
        ElemSearch(KE1, KE2)
    End Sub

    <Fact>
    Public Sub ZoomKeepsJustTheBoxedElementsAndAnEmptyBoxChangesNothing()
        Dim result = OpenSample()
        Dim bmp = Paint(result)
        Dim scale = XYscale
        Dim x, y As Single
        Centre(ElementOf(1), x, y)
        Dim fieldOne = ColourAt(bmp, x, y)
        Centre(ElementOf(3), x, y)
        Dim fieldThree = ColourAt(bmp, x, y).ToArgb()

        ' A box around x 4..6, which is field 3.
        Drag(3.9F, 3.1F, 6.1F, -0.1F)
        Dim boxed = Enumerable.Range(1, Nelem).Where(Function(e) NNfield(e) = 3).ToList()
        Assert.Equal(boxed.First(), KE1)
        Assert.Equal(boxed.Last(), KE2)
        For e = 1 To Nelem
            Assert.Equal(If(boxed.Contains(e), 1, 0), KdrawElem(e))
        Next e

        bmp = Paint(result)
        Assert.True(XYscale > scale)
        Assert.False(Enumerable.Range(0, bmp.Width).Any(Function(px) Enumerable.Range(0, bmp.Height).Any(Function(py) bmp.GetPixel(px, py) = fieldOne)))

        ' A box in the empty band above the model.
        Dim marks = CType(KdrawElem.Clone(), Integer())
        Drag(4.2F, 3.08F, 5.8F, 3.02F)
        Assert.True(KE1 < 1)
        Assert.Equal(marks, KdrawElem)

        ' A click without a drag makes a box of the clicked point alone.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(result.PictureBox1, {New MouseEventArgs(MouseButtons.Left, 1, 200, 150, 0)})
        Assert.Equal(200.0F, Xmouse(2))
        Assert.Equal(150.0F, Ymouse(2))

        ' A box over the bottom row of fields 2 and 3: the colours spread over those two fields,
        ' so field 3 keeps the top colour.
        result.Button1.PerformClick()
        Drag(1.9F, 1.1F, 6.1F, -0.1F)
        Assert.Equal(3, KE1)
        Assert.Equal(fieldThree, ColourAt(Paint(result), x, y).ToArgb())
    End Sub

    <Fact>
    Public Sub RedrawShowsTheWholeModelAgainAndTheOtherButtonsLeave()
        Dim result = OpenSample()
        Paint(result)
        Drag(3.9F, 3.1F, 6.1F, -0.1F)
        result.Button1.PerformClick()
        Assert.Equal(1, KE1)
        Assert.Equal(Nelem, KE2)
        Assert.All(KdrawElem.Skip(1), Sub(m) Assert.Equal(1, m))
        Dim x, y As Single
        Centre(ElementOf(1), x, y)
        Assert.NotEqual(Color.White.ToArgb(), ColourAt(Paint(result), x, y).ToArgb())

        result.Button2.PerformClick()
        Assert.True(result.IsDisposed)
        Assert.Equal(SamplePath, Opened(Of ELPos1)().TextBox1.Text)

        CloseAll()
        result = OpenSample()
        result.Button3.PerformClick()
        Assert.True(result.IsDisposed)
    End Sub

    <Fact>
    Public Sub TitleChangeShowsTheNewTitle()
        Dim result = OpenSample()
        result.Button5.PerformClick()
        Dim title = Opened(Of ELPos7)()
        Assert.Equal(TitlMesh, title.TextBox1.Text)
        title.TextBox1.Text = "新しいタイトル"
        title.Button1.PerformClick()
        Assert.True(title.IsDisposed)
        Assert.Contains("新しいタイトル", Opened(Of ELPos6)().Label2.Text)
    End Sub
End Class
