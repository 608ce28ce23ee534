''' <summary>
''' Shows a finite-element mesh as a filled contour map, colouring each element by its integer level
''' in NNfield and drawing the mesh edges over the colours, and lets the user zoom in by dragging a
''' box. The view lives in shared state: the element range KE1..KE2 and the per-element flags in
''' KdrawElem. Load and Button1 reset that state to the whole mesh, and the mouse-up handler narrows
''' it. Paint, the zoom and the print page each set the pixel bounds Xlower..Yupper first and then
''' run the same chain: axis and scale setup, the level search in ProCheck, the fills in ProDraw and
''' the edges in MeshDraw. The other buttons print, close the form, or hand over to ELPos1 or
''' ELPos7.
''' </summary>
Public Class ELPos6

    ''' <summary>
    ''' Last mouse position seen during a drag, which MouseMove uses to skip events where the
    ''' pointer did not move.
    ''' </summary>
    Private Xmb As Single
    Private Ymb As Single
    ''' <summary>
    ''' Drag box in picture-box pixels, kept with a non-negative width and height whichever way the
    ''' drag goes.
    ''' </summary>
    Private XYfocus As Rectangle


    Private Sub ELPos6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DesktopLocation = New Point(50, 0)

        Dim message As String
        Dim xf As Integer
        'フォーム開始
        message = "モデルタイトル：" & TitlMesh
        Label2.Text = message
        '-----------------------
        'メッシュアップ
        KnumComp()
        ' Start with every element 1..Nelem in range and flagged for drawing, the same reset that
        ' Button1 performs.
        KE1 = 1
        KE2 = Nelem
        For xf = 1 To Nelem
            KdrawElem(xf) = 1
        Next xf

    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint

        Dim gr As Graphics = e.Graphics

        ' The plot area leaves 40 px at the left, 140 at the right, 20 at the top and 45 at the
        ' bottom, so a 600x400 box gives X 40..460 and Y 20..355. These shared bounds must be set
        ' before DrawExecute2 reads them.
        Xlower = 40
        Xupper = PictureBox1.Width - 140
        Ylower = 20
        Yupper = PictureBox1.Height - 45
        gr.Clear(Color.White)

        '  コンターの計算と作図部分
        '  コンター図 KE1〜KE2
        DrawExecute2(gr)
        If Koutline = 1 Then
            OutlineDraw(gr, KE1, KE2)
        End If
    End Sub

    Private Sub DrawExecute2(ByRef gr As Graphics)
        'コンターの計算と作図部分
        'コンター図 KE1〜KE2
        Dim dx, dy As Single
        Dim i As Integer
        Dim fieldstart, fieldend As Integer
        Dim lx As Single
        Dim ly As Single

        dx = gr.DpiX          '解像度(dpi)
        dy = gr.DpiY

        ' lx and ly are the plot size taken from whatever bounds the caller set, so the same
        ' routine serves both the screen and the printed page.
        lx = Xupper - Xlower       '描画領域の横寸法
        ly = Yupper - Ylower
        AxisCheck(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

        i = 0 '1=印刷
        DrawScale(i, dx, dy, lx, ly, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        ' Order matters here: the level range must be known before ProDraw maps levels to colours,
        ' and MeshDraw runs last so the edges lie on top of the filled elements.
        ProCheck(fieldstart, fieldend, KE1, KE2)
        ProDraw(gr, fieldstart, fieldend, KE1, KE2)
        MeshDraw(gr, KE1, KE2)
        '-----------------------

    End Sub

    Private Sub MeshDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer)
        '作図実行サブルーチン
        Dim ip As Integer
        Dim j As Integer
        Dim je As Integer
        Dim spen As Pen
        Dim iel As Integer
        Dim kel1 As Integer
        Dim xx1 As Single
        Dim xx2 As Single
        Dim xy1 As Single
        Dim xy2 As Single
        spen = New Pen(Color.Black)

        'メッシュ描画
        For iel = k1 To k2
            ' Flag values 1 and 0 both get edges here, while ProDraw fills only flag 1, so an
            ' element flagged 0 appears as an outline without colour.
            If KdrawElem(iel) = 1 Or KdrawElem(iel) = 0 Then
                ' Type 204 has four corners; every other type is drawn with three.
                kel1 = 3
                '三角要素の場合は注意する
                If Nelecon(iel) = 204 Then
                    kel1 = 4
                End If
                ' The pen starts at the last corner so the loop closes the polygon: a four-corner
                ' element is drawn as edges 4-1, 1-2, 2-3 and 3-4.
                ip = KnumPR(NNelem(iel, kel1))
                xx1 = X(ip)
                xy1 = Y(ip)
                ' XYCalc maps the corners to pixels as it does for ProDraw's fill.
                XYCalc(xx1, xy1)
                For j = 1 To kel1 Step 1
                    je = KnumPR(NNelem(iel, j))
                    xx2 = X(je)
                    xy2 = Y(je)
                    '要素の描画（2次元）座標変換
                    XYCalc(xx2, xy2)
                    gr.DrawLine(spen, xx1, xy1, xx2, xy2)
                    xx1 = xx2
                    xy1 = xy2
                Next j
            End If

        Next iel
        spen.Dispose()

    End Sub

    Private Sub ProDraw(ByRef gr As Graphics, ByVal fieldstart As Integer, ByVal fieldend As Integer, ByVal k1 As Integer, ByVal k2 As Integer)
        Dim iel As Integer
        Dim ip As Integer
        Dim j As Integer
        Dim color1 As Drawing.Color
        Dim kdot As Integer
        Dim contnum(Nfield) As Single
        Dim contlevel As Integer
        Dim px As Single
        Dim py As Single
        Dim kel1 As Integer

        '色を設定するためのデータ作成
        color1 = Color.FromArgb(0, &H1, &H7F)
        ' kdot is the number of level steps in the range; when all elements share one level it
        ' would be zero, so it is forced to 1 to keep the division below defined.
        kdot = fieldend - fieldstart
        If kdot = 0 Then
            kdot = 1
        End If

        For j = 0 To kdot Step 1
            ' Levels are spread evenly over 0..511: with fieldstart 2 and fieldend 6, kdot is 4
            ' and contnum holds 0, 127.75, 255.5, 383.25 and 511.
            contnum(j) = 511.0# * j / kdot
            Call ColorSet(contnum(j), color1)
        Next j

        'カラーマップ作図のためのデータ読み込み
        For iel = k1 To k2
            If KdrawElem(iel) = 1 Then
                kel1 = 3
                If Nelecon(iel) = 204 Then
                    kel1 = 4
                End If
                For j = 1 To kel1
                    ip = KnumPR(NNelem(iel, j))
                    px = X(ip)
                    py = Y(ip)
                    XYCalc(px, py)
                    ' Corners go into Xdraw and Ydraw from index 1, and kel1 tells PaintExe how
                    ' many of them make up the polygon.
                    Xdraw(j) = px
                    Ydraw(j) = py
                Next j
                ' The lowest level in k1..k2 maps to contnum(0) and the highest to contnum(kdot),
                ' so a zoom spreads the colours over the levels it holds.
                contlevel = NNfield(iel) - fieldstart    '2006.0126
                ' Continuing the example, an element at level 4 gets contlevel 2 and the value
                ' 255.5.
                Call ColorSet(contnum(contlevel), color1)
                Call PaintExe(gr, kel1, color1, 0)
            End If

        Next iel

    End Sub
    Private Sub ProCheck(ByRef fieldstart As Integer, ByRef fieldend As Integer, ByVal k1 As Integer, ByVal k2 As Integer)
        'コンター図　出現値の中の最大、最小値の検索部分
        Dim km As Integer
        dim im as integer

        ' km records whether a level has been seen yet: the first element seeds both ends and
        ' later elements only widen them. If k1 exceeds k2, the loop never runs and both ByRef
        ' outputs keep the caller's values.
        km = 0
        For im = k1 To k2
            If km = 0 Then
                km = 1
                fieldstart = NNfield(im)
                fieldend = NNfield(im)
            Else
                If NNfield(im) < fieldstart Then
                    fieldstart = NNfield(im)
                End If
                If NNfield(im) > fieldend Then
                    fieldend = NNfield(im)
                End If
            End If
        Next im

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Opens ELPos1 before closing this form.
        Dim ff As Form = New ELPos1()
        ff.Show()
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        '印刷処理
        Dim gr As Graphics
        Dim dx As Single
        Dim dy As Single
        Dim fieldend As Integer
        Dim fieldstart As Integer
        Dim titleFont As Font = New Drawing.Font("arial", 10)
        gr = e.Graphics

        gr.Clear(Color.White)
        Dim mess As String

        mess = "モデルタイトル：" & TitlMesh
        gr.DrawString(mess, titleFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top)

        ' The page plot starts at the margin corner, 45 units below the title. It is 40 wider and
        ' 20 taller than the screen plot for the same picture box.
        Xlower = e.MarginBounds.Left
        Xupper = e.MarginBounds.Left + PictureBox1.Width - 140
        Ylower = e.MarginBounds.Top + 45
        Yupper = e.MarginBounds.Top + PictureBox1.Height
        '描画領域の設定と，作図サブルーチン
        Kprinter = 1
        dx = gr.DpiX          '解像度(dpi)
        dy = gr.DpiY
        Dim lx As Single = Xupper - Xlower       '描画領域の横寸法
        Dim ly As Single = Yupper - Ylower

        AxisCheck(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

        '作図
        Dim i As Integer = 0 '1=印刷
        ' DrawScale gets 0 here too, the same value the screen path passes.
        DrawScale(i, dx, dy, lx, ly, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

        Call ProCheck(fieldstart, fieldend, KE1, KE2)
        Call ProDraw(gr, fieldstart, fieldend, KE1, KE2)
        Call MeshDraw(gr, KE1, KE2)
        Kprinter = 0
        titleFont.Dispose()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Print raises PrintPage, which draws the current KE1..KE2 view.
        PrintDocument1.Print()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        'マウスがクリックされたとき
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Xmb = e.X
        Ymb = e.Y

        Xmouse(1) = Xmb
        Ymouse(1) = Ymb
        ' Both corners start here, so a click without a drag gives a box of this one point.
        Xmouse(2) = Xmb
        Ymouse(2) = Ymb
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        'マウスの移動時の処理
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        ' Events with no change in position are skipped, so the box is redrawn only when the
        ' pointer actually moves.
        If e.X = Xmb And e.Y = Ymb Then
            Exit Sub
        End If
        Xmb = e.X
        Ymb = e.Y

        'MOUSE UP
        Xmouse(2) = Xmb
        Ymouse(2) = Ymb

        If Xmouse(1) < 0 Then
            System.Diagnostics.Debugger.Break()
        End If
        ' The box is normalised so X and Y hold the smaller corner; for example, a drag from
        ' (200,150) to (120,90) gives X 120, Y 90, width 80 and height 60.
        If Xmouse(1) > Xmouse(2) Then
            XYfocus.X = Xmouse(2)
            XYfocus.Width = Xmouse(1) - Xmouse(2)
        Else
            XYfocus.X = Xmouse(1)
            XYfocus.Width = Xmouse(2) - Xmouse(1)
        End If

        If Ymouse(1) > Ymouse(2) Then
            XYfocus.Y = Ymouse(2)
            XYfocus.Height = Ymouse(1) - Ymouse(2)
        Else
            XYfocus.Y = Ymouse(1)
            XYfocus.Height = Ymouse(2) - Ymouse(1)
        End If
        ' Kind 1 draws the dotted box straight onto the picture box without a repaint.
        DrawFocusRect(1)
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        '要素画面への出力処理
        Dim dummy As Integer
        Dim Message As String
        Dim Title As String
        Dim answer As Integer
        Dim itemp As Integer
        Dim ksave(Nelem) As Integer
        Dim kek1 As Integer
        Dim kek2 As Integer
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single

        ' The corners are copied before the dialog and written back after it, so the zoom uses the
        ' box as it was dragged.
        x1 = Xmouse(1)
        y1 = Ymouse(1)
        x2 = Xmouse(2)
        y2 = Ymouse(2)
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Message = "選択領域を拡大しますか？"
        ' Answering No repaints through Paint, which clears the drag box and leaves the view
        ' unchanged.
        answer = MsgBox(Message, vbYesNo, "画像の拡大")
        If answer = vbNo Then
            PictureBox1.Refresh()
            Exit Sub
        End If
        Xmouse(1) = x1
        Ymouse(1) = y1
        Xmouse(2) = x2
        Ymouse(2) = y2

        ' After these swaps, corner 1 is top-left and corner 2 is bottom-right in pixels before
        ' MouseCalc runs.
        If Xmouse(1) > Xmouse(2) Then
            itemp = Xmouse(1)
            Xmouse(1) = Xmouse(2)
            Xmouse(2) = itemp
        End If
        If Ymouse(1) > Ymouse(2) Then
            itemp = Ymouse(1)
            Ymouse(1) = Ymouse(2)
            Ymouse(2) = itemp
        End If
        MouseCalc()

        kek1 = KE1
        kek2 = KE2

        ' The current range and its flags are saved so they can be put back if the search finds no
        ' element.
        For itemp = kek1 To kek2
            ksave(itemp) = KdrawElem(itemp)
        Next itemp

        '選択領域
        ElemSearch(KE1, KE2)
        ' A KE1 below 1 after the search means no element fell inside the box; the old range and
        ' flags are restored and the previous view is repainted.
        If KE1 < 1 Then
            Title = "操作エラー"
            Message = "拡大する要素がありません！"
            dummy = MsgBox(Message, vbOKOnly, Title)
            KE1 = kek1
            KE2 = kek2
            For itemp = kek1 To kek2
                KdrawElem(itemp) = ksave(itemp)
            Next itemp
            PictureBox1.Refresh()
        Else
            ' The zoomed view is drawn at once, and later Paint events show the same view because
            ' they read the updated KE1 and KE2.
            Dim gr As Graphics
            gr = PictureBox1.CreateGraphics()
            gr.Clear(Color.White)

            '  コンターの計算と作図部分
            '  コンター図 KE1〜KE2
            DrawExecute2(gr)
            If Koutline = 1 Then
                OutlineDraw(gr, KE1, KE2)
            End If
            gr.Dispose()


        End If

    End Sub

    Private Sub DrawFocusRect(ByVal kind As Integer)
        '注目マーク
        Dim cpen As Pen
        Dim gr As Graphics
        ' Kind 0 erases the box by repainting the whole picture box.
        If kind = 0 Then
            PictureBox1.Refresh()
            Exit Sub
        End If

        gr = PictureBox1.CreateGraphics()
        '黒グレー
        cpen = New Pen(Color.Gray, 2)
        cpen.DashStyle = Drawing2D.DashStyle.Dot
        gr.DrawRectangle(cpen, XYfocus)
        cpen.Dispose()
        gr.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Resets the view to the whole mesh and redraws it at once.
        KE1 = 1
        KE2 = Nelem
        Dim i As Integer
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next i
        Dim gr As Graphics
        gr = PictureBox1.CreateGraphics()
        gr.Clear(Color.White)

        '  コンターの計算と作図部分
        '  コンター図 KE1〜KE2
        DrawExecute2(gr)
        If Koutline = 1 Then
            OutlineDraw(gr, KE1, KE2)
        End If
        gr.Dispose()

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ff As Form = New ELPos7()

        ' TitleChangeFlg is set to 6 before ELPos7 is shown.
        TitleChangeFlg = 6

        ff.Show()
        Me.Close()

    End Sub

End Class
