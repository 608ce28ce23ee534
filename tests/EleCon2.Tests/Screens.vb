Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the screens as a user would, through ELPos1 and the buttons, and reads what ELPos6 paints.
''' </summary>
Module Screens
    Public ReadOnly SamplePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.msh")

    ''' <summary>ELPos1 with the sample typed in and 表示 pressed; returns the ELPos6 it opens.</summary>
    Function OpenSample(Optional ByVal outline As Boolean = False) As ELPos6
        Dim start As New ELPos1()
        start.Show()
        start.TextBox1.Text = SamplePath
        start.CheckBox1.Checked = outline
        start.Button1.PerformClick()
        Return Opened(Of ELPos6)()
    End Function

    Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) Not f.IsDisposed)
    End Function

    Function Paint(ByVal screen As ELPos6) As Bitmap
        Dim box = screen.PictureBox1
        Dim bmp As New Bitmap(box.Width, box.Height)
        box.DrawToBitmap(bmp, New Rectangle(0, 0, box.Width, box.Height))
        Return bmp
    End Function

    ''' <summary>The painted colour at model point (x, y), through the scale of the last paint.</summary>
    Function ColourAt(ByVal bmp As Bitmap, ByVal x As Single, ByVal y As Single) As Color
        XYCalc(x, y)
        Return bmp.GetPixel(CInt(x), CInt(y))
    End Function

    ''' <summary>The centre of element e in model coordinates.</summary>
    Sub Centre(ByVal e As Integer, ByRef x As Single, ByRef y As Single)
        Dim n As Integer = If(Nelecon(e) = 204, 4, 3)
        x = 0 : y = 0
        For j = 1 To n
            x += ECCom.X(KnumPR(NNelem(e, j))) / n
            y += ECCom.Y(KnumPR(NNelem(e, j))) / n
        Next j
    End Sub

    Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub
End Module
