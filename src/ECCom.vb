''' <summary>
''' Holds the shared state of a finite-element viewer and the routines that load a mesh, its results
''' and a temperature history, then scale and draw them. InFiRe reads nodes and elements and sizes
''' the node and element arrays, KnumComp then builds KnumPR to turn a node number into an array
''' index, and ReFiRe and ReFiReTemp read per-element, per-node and per-step values into arrays
''' sized from those counts, so the calls must come in that order. DrawScale fixes XYscale and Cfix,
''' after which XYCalc maps model coordinates to pixels and MouseCalc maps two mouse points back.
''' AxisCheck, OutlineDraw, tValueCheck and ElemSearch all work over the elements flagged in
''' KdrawElem, and tValueCheck leaves nodal values in Gval together with their range. The arrays
''' read from files are filled from index 1, leaving index 0 unused.
''' </summary>
Module ECCom
    Public Fauto As String   'Htm_Flow.vb, Htm_Therm.vb, Htm_Mesh.vb
    Public Fm As String      'Form_Mesh.vb, Htm_Mesh.vb
    Public Fy As String      'Form_Post.vb, Htm_Post.vb
    Public FyT As String     'Form_Post.vb, Htm_Post.vb

    Public Avisc(5) As Single   'Htm_Flow.vb, Htm_Post.vb, Form_Post.vb
    Public Carrow As Single    'Htm_Post.vb, Form_Post.vb，Decomposition.vb
    Public Ctherm As Single    'Htm_Therm.vb, Htm_Post.vb
    Public Cvector As Single   'Htm_Flow.vb, Htm_Post.vb, Form_Post.vb
    Public PosGaus(3) As Single 'Htm_Mesh.vb, Htm_Therm.vb,Htm_post.vb
    Public WeightG(3) As Single 'Htm_Mesh.vb, Htm_Therm.vb,Htm_post.vb
    Public Rou As Single       'Htm_Therm.vb, Htm_Post.vb
    Public Rmyu As Single      'Htm_Flow.vb, Htm_Post.vb
    Public Rlamda As Single    'Htm_therm.vb, Htm_Post.vb
    Public KTemp As Integer
    Public TempCheck As Integer  '電磁場解析と熱釣り合い解析の結果を読み込んで為の要素
    ''' <summary>
    ''' Totalled by ReFiReTemp from the Step section and used as the column count of TempTable and
    ''' the loop bound of Ksort case 6.
    ''' </summary>
    Public TempCount As Integer  '熱解析結果のタイムステップ数
    Public TempCnt As Integer    'temp.fem のステップ数
    ''' <summary>
    ''' An element takes part in tValueCheck only when its NNfield value equals one of the WorkCount
    ''' entries of WorkTable.
    ''' </summary>
    Public WorkCount As Integer  '熱解析と連成を行う電磁場のフィールド数
    Public WorkTable() As Integer    '同上
    ''' <summary>
    ''' Indexed by node index and time sample; rows are written with the index read from the file,
    ''' not through KnumPR.
    ''' </summary>
    Public TempTable(,) As Double
    Public StepCount() As Integer    'temp.fem の各ステップ数
    Public TimeGap() As Double       '同 時間間隔
    Public StepGap() As Integer      '同 連成しない時間離れ
    ''' <summary>
    ''' Number of result sets, taken from the first value of the ReFiRe file; it is the first
    ''' dimension of Eval, GGval, Gval, Bx and By.
    ''' </summary>
    Public QTableMax As Integer
    Public QTableCnt As Integer
    Public Tempi As Single          'Htm_Therm.vb, Htm_Post.vb, Form_Post.vb
    Public TitlMesh As String        'Htm_Flow.vb, Htm_Therm.vb, Form_Mesh.vb, Htm_Post.vb
    Public TitlPst As String         'Htm_Post.vb, Htm_Mesh.vb
    Public XaxisMin As Single        'Htm_Post.vb
    Public XaxisMax As Single        'Htm_Post.vb
    Public YaxisMin As Single        'Htm_Post.vb
    Public YaxisMax As Single        'Htm_Post.vb
    ''' <summary>
    ''' Pixels per model unit chosen by DrawScale; XYCalc and MouseCalc use it with Cfix in opposite
    ''' directions.
    ''' </summary>
    Public XYscale As Single
    ''' <summary>
    ''' Xlower is the pixel x at which XaxisMin lands, and Yupper the pixel y of YaxisMin, because y
    ''' is counted downward from it.
    ''' </summary>
    Public Xlower As Single
    Public Xupper As Single
    Public Ylower As Single
    Public Yupper As Single
    Public VdispMin As Single        'Htm_Post.vb
    Public VdispMax As Single        'Htm_Post.vb
    Public KE1 As Integer            'Htm_Post.vb, Decomposition.vb
    Public KE2 As Integer            'Htm_Post.vb, Decomposition.vb
    Public Kfile As Integer          'Form_Post.vb
    Public KindFlow As Integer       'Htm_Post.vb, Form_Post.vb
    Public KindMesh As Integer       'Htm_Post.vb, Form_Post.vb, Form_Mesh.vb
    Public KindPost As Integer       'Htm_Post.vb, Form_Post.vb, Form_Mesh.vb
    Public KindTherm As Integer      'Htm_Post.vb, Form_Post.vb
    Public KLE1 As Integer           'Htm_Post.vb
    Public KLE2 As Integer           'Htm_Post.vb
    Public KnumDisp As Integer       'Htm_Post.vb,Decomposition.vb
    Public KnumMax As Integer        'Htm_Post.vb
    Public KnumSize As Integer       'Htm_Post.vb
    Public Kvalue As Integer         'Htm_Post.vb, Form_Post.vb, Form_Mesh.vb
    Public Kvisc As Integer          'Htm_Post.vb, Form_Post.vb
    Public MeshX As Integer          'Htm_Therm.vb, Htm_Post.vb
    Public MeshY As Integer          'Htm_Therm.vb, Htm_Post.vb
    Public Mabiki As Integer         'Form_post.vb, Htm_Post.vb,Decomposition.vb    
    Public InitData As Integer
    Public Nall As Integer           'Htm_Post.vb
    Public Nbound As Integer         'Form_Mesh.vb, Htm_Flow.vb, Htm_Mesh.vb
    Public NBtemp As Integer         'Htm_Therm.vb, Form_Mesh.vb, Htm_Mesh.vb
    Public Ndim As Integer           'Htm_Mesh.vb
    Public NDisp As Integer          'Htm_Post.vb
    Public Nelem As Integer          'Htm_Flow.vb, Htm_Mesh.vb, Htm_Post.vb, Form_Mesh.vb, Form_Post.vb,Decomposition.vb
    Public NewMesh As Integer        'Htm_Post.vb
    Public Ngaus As Integer          'Htm_Therm.vb, Htm_Mesh.vb, Htm_Post.vb, Form_Mesh.vb，Decomposition.vb
    Public Nhole As Integer          'Htm_Flow.vb
    Public Nkelem As Integer         'Htm_Mesh.vb
    Public Npdef As Integer          'Htm_Mesh.vb
    Public Npoint As Integer         'Htm_Therm.vb, Htm_Mesh.vb, Htm_Post.vb, Form_Post.vb, Decomposition.vb
    Public Nprof As Integer          'Htm_Flow.vb
    Public Nstep As Integer          'Htm_Flow.vb, Htm_Mesh.vb, Htm_Therm.vb, Form_Mesh.vb
    Public Ntype As Integer          'Htm_Flow.vb, Htm_Mesh.vb, Htm_Therm.vb, Form_Post.vb, Form_Mesh.vb
    Public Nvar As Integer           'Htm_Therm.vb
    Public Nfield As Integer         'Htm_Mesh.vb, Form_Post.vb, Htm_Post.vb
    Public TitleChangeFlg As Integer
    Public Koutline As Integer       'Htm_Post.vb
    ''' <summary>
    ''' Selects what tValueCheck ranges: 0 for element Eval values, 2, 3 and 4 for nodal averages of
    ''' Bx, By and Eval, 6 for temperatures.
    ''' </summary>
    Public Ksort As Integer          'Htm_Post.vb
    ''' <summary>
    ''' Zero makes DrawScale take Cfix from the two DPI values; any other value forces Cfix to 1.
    ''' </summary>
    Public Kprinter As Integer       'Htm_Post.vb, Form_Post.vb
    ' <<jx>>元データ       <<input>>
    Public Cfix As Single            'Htm_Post.vb
    Public Jfix() As Integer         'Htm_Post.vb
    Public Jpoint() As Integer       'Htm_Therm.vb, Htm_Mesh.vb
    ''' <summary>
    ''' Node number from the file for each array index, in GRID read order.
    ''' </summary>
    Public KnumPoint() As Integer    'Htm_Mesh.vb, Htm_Post.vb
    ''' <summary>
    ''' Inverse of KnumPoint built by KnumComp: maps a node number to its array index, with 0 for
    ''' numbers not in use.
    ''' </summary>
    Public KnumPR() As Integer       'Htm_Mesh.vb, Htm_Post.vb
    Public Kprof() As Integer        'Htm_Flow.vb
    Public Krotp() As Integer        'Htm_Flow.vb
    '<<output>>
    Public NNelem(,) As Integer                 'Htm_Therm.vb, Htm_Flow.vb, Htm_Post.vb
    Public NNmesh() As Integer       'Htm_Therm.vb, Htm_Post.vb
    Public Npmesh() As Integer       'Htm_Therm.vb, Htm_Mesh.vb, Htm_Post.vb
    Public NPrefer() As Integer      'Htm_Therm.vb
    Public Nrest() As Integer        'Htm_Therm.vb， Htm_Mesh.vb
    Public NTrest() As Integer       'Htm_Therm.vb
    ''' <summary>
    ''' Element type code; every loop here treats 203 as three nodes and 204 as four.
    ''' </summary>
    Public Nelecon() As Integer      'Htm_Post.vb,Decomposition.vb
    ''' <summary>
    ''' Field number of each element, matched against WorkTable and compared by OutlineDraw to find
    ''' boundaries between regions.
    ''' </summary>
    Public NNfield() As Integer     'Htm_Post.vb,Decomposition.vb
    ''' <summary>
    ''' In tValueCheck, the count of included elements touching each node; KKnumsort holds the
    ''' matching sums per result set.
    ''' </summary>
    Public Knumsort() As Integer    '番号によるソート
    Public KKnumsort(,) As Single

    ''' <summary>
    ''' AxisCheck and OutlineDraw take an element only when its flag is exactly 1, while ElemSearch
    ''' treats any positive value as drawn.
    ''' </summary>
    Public KdrawElem() As Integer
    Public Rcp() As Single           'Htm_therm.vb
    Public Vfix() As Single          'Htm_Flow.vb
    Public TempFix() As Single       'Htm_Therm.vb　Htm_Post.vb
    ''' <summary>
    ''' Indexed by result set and element number, like Bx and By.
    ''' </summary>
    Public Eval(,) As Single         'Htm_Post.vb
    ''' <summary>
    ''' Indexed by result set and node index, filled from GVAL sections.
    ''' </summary>
    Public GGval(,) As Single        'Htm_Post.vb
    Public Theta1() As Single        'Htm_Post.vb
    Public Theta2() As Single        'Htm_Post.vb
    Public X() As Single             'Htm_Flow.vb, Htm_Mesh.vb, Htm_Therm.vb
    Public Y() As Single             'Htm_Flow.vb, Htm_Mesh.vb, Htm_Therm.vb
    Public Z() As Single             'Htm_Flow.vb, Htm_Mesh.vb, Htm_Therm.vb
    Public Xcp() As Single
    Public Ycp() As Single
    Public Xdef() As Single          'Htm_Flow.vb
    Public Ydef() As Single          'Htm_Flow.vb
    Public Bx(,) As Single           'Htm_Post.vb
    Public By(,) As Single           'Htm_Post.vb
    ''' <summary>
    ''' Nodal values per result set written by tValueCheck.
    ''' </summary>
    Public Gval(,) As Single         'Htm_Post.vb
    ''' <summary>
    ''' One value per element with no set index, so each EVAL section overwrites it and the last
    ''' set's values remain.
    ''' </summary>
    Public Pval() As Single         'Htm_Post.vb

    ''' <summary>
    ''' Pixel corners of one polygon, read from index 1 to ncount by PaintExe.
    ''' </summary>
    Public Xdraw(5) As Single   'Htm_Post.vb
    Public Ydraw(5) As Single   'Htm_Post.vb
    Public XE(8) As Single  'Form_Post.vb
    Public YE(8) As Single  'Form_Post.vb
    ''' <summary>
    ''' The two corners of a mouse drag, in pixels until MouseCalc turns them into model coordinates
    ''' in place.
    ''' </summary>
    Public Xmouse(2) As Single     'Functions.vb
    Public Ymouse(2) As Single     'Functions.vb
    Public Kaxis As Integer     'Functions.vb
    Public Kcolorfill As Integer    'Decomposition.vb, Form_post.vb, Htm_post.vb
    ''' <summary>
    ''' Reads a tagged text file line by line, dispatching on the first four characters of each
    ''' line, with the data read from the following lines by Input one delimited value at a time.
    ''' MSIZ must come before GRID and CONC because it allocates the arrays they fill, and a
    ''' repeated MSIZ reallocates and drops what was read before.
    ''' </summary>
    Sub InFiRe(ByVal file As String)
        Dim fn As Integer, Line As String, LineSep As String, strLine As String
        fn = FreeFile()
        FileOpen(fn, file, OpenMode.Input)
        Do Until EOF(fn)
            Line = LineInput(fn)
            LineSep = Mid(Line, 1, 4)
            If (LineSep = "MSIZ") Then
                Input(fn, Nelem)
                Input(fn, Npoint)
                Input(fn, Nfield)
                ' Discards the rest of the line after the three counts so the next pass starts on
                ' a fresh line.
                strLine = LineInput(fn)
                ' Sizes give valid indices 1 to Nelem or Npoint; NNelem gets five columns of which
                ' 1 to 4 are used.
                ReDim NNelem(Nelem, 4)
                ReDim KnumPoint(Npoint)
                ReDim X(Npoint)
                ReDim Y(Npoint)
                ReDim Z(Npoint)
                ReDim Nelecon(Nelem)
                ReDim NNfield(Nelem)
                ReDim KdrawElem(Nelem)
            ElseIf (LineSep = "TITL") Then
                TitlMesh = LineInput(fn)
            ElseIf (LineSep = "GRID") Then
                Dim i As Integer
                Dim l As Integer
                ' Records are node number then x, y and z, stored in read order from index 1
                ' whatever the number; a number of zero or less ends the section.
                i = 1
                Input(fn, l)
                Do
                    KnumPoint(i) = l
                    Input(fn, X(i))
                    Input(fn, Y(i))
                    Input(fn, Z(i))
                    i += 1
                    Input(fn, l)
                Loop Until l <= 0
            ElseIf (LineSep = "CONC") Then
                Dim i As Integer, j As Integer, k As Integer, l As Integer
                ' Each record opens with a value tested only as the end marker, then the type
                ' code, field, three or four node numbers and one trailing value read into k and
                ' not kept; elements are stored in read order from index 1.
                i = 1
                Input(fn, l)
                Do
                    Input(fn, Nelecon(i))
                    If (Nelecon(i) = 203) Then
                        Input(fn, NNfield(i))
                        For j = 1 To 3
                            Input(fn, NNelem(i, j))
                        Next j
                        Input(fn, k)
                    ElseIf (Nelecon(i) = 204) Then
                        Input(fn, NNfield(i))
                        For j = 1 To 4
                            Input(fn, NNelem(i, j))
                        Next j
                        Input(fn, k)
                    End If
                    i += 1
                    Input(fn, l)
                Loop Until l <= 0
            End If
        Loop
        FileClose()
    End Sub
    ''' <summary>
    ''' Sets KnumMax to the highest node number, at least 1, and fills KnumPR as its inverse: for
    ''' KnumPoint 10, 3 and 7, KnumMax is 10 and KnumPR(10) = 1, KnumPR(3) = 2, KnumPR(7) = 3.
    ''' </summary>
    Sub KnumComp()
        Dim i As Integer, j As Integer
        KnumMax = 1
        For i = 1 To Npoint
            j = KnumPoint(i)
            If (j > KnumMax) Then KnumMax = j
        Next i
        ' Numbers not in use stay 0; if two nodes share a number the later index wins.
        ReDim KnumPR(KnumMax)
        For i = 1 To Npoint
            j = KnumPoint(i)
            KnumPR(j) = i
        Next i
    End Sub
    ''' <summary>
    ''' Reads result sets into arrays sized from Nelem and Npoint, and GVAL maps through KnumPR, so
    ''' InFiRe and KnumComp must run first. The first line is skipped and the next value gives the
    ''' number of sets.
    ''' </summary>
    Sub ReFiRe(ByVal file As String)
        Dim Line As String, LineSep As String, fn As Integer
        Dim i As Integer, j As Integer, k As Integer, l As Integer
        fn = FreeFile()
        FileOpen(fn, file, OpenMode.Input)
        LineInput(fn)
        Input(fn, i)
        ' Each ReDim clears earlier results; the first dimension is the set counter l, which
        ' starts at 1.
        ReDim Eval(i, Nelem)
        ReDim GGval(i, Npoint)
        ReDim Gval(i, Npoint)
        ReDim Bx(i, Nelem)
        ReDim By(i, Nelem)
        ReDim Pval(Nelem)

        QTableMax = i  '追加
        ' k acts as a flag: while it is 0 one line is read and dropped before the tag line. It is
        ' 0 on the first pass and after each EVAL section, but a GVAL section normally leaves it
        ' holding a node index, so no line is dropped after one.
        k = 0
        l = 1
        Do Until EOF(fn)
            If (k = 0) Then
                Line = LineInput(fn)
                k = 1
            End If
            Line = LineInput(fn)
            LineSep = Mid(Line, 1, 4)
            If (LineSep = "TITL") Then
                TitlPst = LineInput(fn)
            ElseIf (LineSep = "EVAL") Then
                Input(fn, j)
                Do Until j <= 0
                    Input(fn, Bx(l, j))
                    Input(fn, By(l, j))
                    Input(fn, k)
                    Input(fn, Eval(l, j))
                    Input(fn, Pval(j))
                    Input(fn, j)
                Loop
                ' Only an EVAL section moves on to the next set, so a GVAL section is filed under
                ' the set whose EVAL section follows it.
                l += 1
                k = 0
            ElseIf (LineSep = "GVAL") Then
                Input(fn, j)
                Do Until j <= 0
                    ' Node numbers are mapped through KnumPR, so GGval is indexed like X and Y.
                    k = KnumPR(j)
                    Input(fn, GGval(l, k))
                    Input(fn, j)
                Loop
            End If
        Loop
        FileClose()
    End Sub
    ''' <summary>
    ''' Reads the temperature history, where tag order matters: Temp sizes the step arrays and
    ''' WorkTable, Step fills them and totals TempCount, and any other line starts a node table that
    ''' needs TempCount and Npoint already set.
    ''' </summary>
    Sub ReFiReTemp(ByVal file As String)
        Dim Line As String, LineSep As String, fn As Integer
        Dim i As Integer, j As Integer
        fn = FreeFile()
        FileOpen(fn, file, OpenMode.Input)
        ' 例えば temp.fem が無い場合も起こりうるので
        ' マニュアルで細かく定義するべし
        TempCount = 0
        Do Until EOF(fn)
            Line = LineInput(fn)
            LineSep = Mid(Line, 1, 4)
            If (LineSep = "Temp") Then 'タイムステップ数 TempCntを調べる
                Input(fn, TempCnt)
                ReDim StepCount(TempCnt)
                ReDim TimeGap(TempCnt)
                ReDim StepGap(TempCnt)
                Input(fn, WorkCount)
                ReDim WorkTable(WorkCount)
                For i = 1 To WorkCount
                    Input(fn, WorkTable(i))
                Next i
            ElseIf (LineSep = "Step") Then
                For i = 1 To TempCnt
                    Input(fn, StepCount(i)) ' i 番目のステップ番号
                    Input(fn, TimeGap(i))  ' i 番目の再計算を指定するためのスパン
                    Input(fn, StepGap(i))  ' i 番目の各ステップ間の感覚(但し刻み幅を替えたときに最後のステップとなる)
                    ' Int floors the quotient: entries (100, gap 10) and (50, gap 25) give 10 + 2
                    ' = 12 columns in TempTable.
                    TempCount += Int(StepCount(i) / StepGap(i)) ' 与えられたスパン毎に積算する
                Next i
            Else
                ' Each record is a node index followed by TempCount values; after the closing
                ' index of zero or less one more value is read and dropped.
                ReDim TempTable(Npoint, TempCount)
                Input(fn, i)
                Do Until i <= 0
                    For j = 1 To TempCount
                        Input(fn, TempTable(i, j))
                    Next j
                    Input(fn, i)
                Loop
                Input(fn, i)
            End If
        Loop
        FileClose()
    End Sub
    ''' <summary>
    ''' Rounds tf in place to kfnum decimal places, up when kind is positive and down otherwise, and
    ''' keeps it when tf has no fractional part. For tf 3.14159 and kfnum 2, tfrac is 314.159, tfm
    ''' is 3 and tfrem is 14.159, so kind 1 gives 315 / 100 = 3.15 and kind 0 gives 3.14.
    ''' </summary>
    Sub Rounding(ByVal kind As Integer, ByVal kfnum As Integer, ByRef tf As Single)
        Dim tfnum, tfrem, tfrac, tfm As Single
        tfnum = 10 ^ kfnum
        tfrac = tf * tfnum
        tfm = Int(tfrac / tfnum)
        tfrem = tfrac - tfnum * tfm
        If (tfrem = 0) Then
            tf = CInt(tfrac) / tfnum
        ElseIf (kind > 0) Then
            tf = Int(tfrac + 1) / tfnum
        Else
            tf = Int(tfrac) / tfnum
        End If
    End Sub
    ''' <summary>
    ''' Returns one more than the smallest power of ten that lifts tf to 1 or above: for 0.034 the
    ''' loop tries 0.034, 0.34 and 3.4 and ends with figure 3, and any tf of 1 or more gives 1. The
    ''' loop stops only once the product reaches 1, so tf has to be positive.
    ''' </summary>
    Sub Minfigure(ByVal tf As Single, ByRef figure As Integer)
        Dim tfnum, tfrac As Single
        figure = 0
        Do
            tfnum = 10 ^ figure
            tfrac = tf * tfnum
            figure += 1
        Loop Until (Int(tfrac) > 0)
    End Sub
    ''' <summary>
    ''' Picks XYscale so the ranges xmin to xmax and ymin to ymax fit a box xlen by ylen, taking the
    ''' smaller axis scale so both fit. With Cfix 1, xlen 600, ylen 400 and ranges 10 by 5, tfx is
    ''' 60 and tfy is 80, so XYscale is 60. icheck 1 swaps the roles, fitting the y range across
    ''' xlen and the x range down ylen.
    ''' </summary>
    Sub DrawScale(ByRef icheck As Integer, ByVal dpixb As Single, _
                  ByVal dpiyb As Single, ByVal xlen As Single, _
                  ByVal ylen As Single, ByVal xmin As Single, ByVal xmax As Single, _
                  ByVal ymin As Single, ByVal ymax As Single)
        Dim xaxis As Single, yaxis As Single
        Dim tfx As Single, tfy As Single

        If (Kprinter = 0) Then
            Cfix = dpiyb / dpixb
        Else
            Cfix = 1
        End If
        xaxis = xmax - xmin
        yaxis = ymax - ymin
        Select Case icheck
            Case 0
                ' Cfix is applied to the axis that XYCalc later stretches or shrinks, so the
                ' fitted range meets the box edge exactly.
                If (Cfix < 1) Then
                    If (xaxis <> 0) Then tfx = xlen / xaxis
                    If (yaxis <> 0) Then tfy = ylen / yaxis / Cfix
                Else
                    If (xaxis <> 0) Then tfx = Cfix * xlen / xaxis
                    If (yaxis <> 0) Then tfy = ylen / yaxis
                End If
                ' A zero range leaves that axis scale unset, so the other axis decides.
                If (xaxis = 0) Then
                    XYscale = tfy
                ElseIf (yaxis = 0) Then
                    XYscale = tfx
                ElseIf (tfy < tfx) Then
                    XYscale = tfy
                Else
                    XYscale = tfx
                End If
            Case 1
                If (Cfix < 1) Then
                    If (yaxis <> 0) Then tfx = xlen / yaxis
                    If (xaxis <> 0) Then tfy = ylen / xaxis / Cfix
                Else
                    If (yaxis <> 0) Then tfx = Cfix * xlen / yaxis
                    If (xaxis <> 0) Then tfy = ylen / xaxis
                End If
                If (yaxis = 0) Then
                    XYscale = tfy
                ElseIf (xaxis = 0) Then
                    XYscale = tfx
                ElseIf (tfy < tfx) Then
                    XYscale = tfy
                Else
                    XYscale = tfx
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Finds the model-coordinate bounding box of the nodes of elements k1 to k2 whose KdrawElem is
    ''' 1, mapping node numbers through KnumPR. The first node found seeds all four limits; if no
    ''' element qualifies the limits come back as passed in.
    ''' </summary>
    Sub AxisCheck(ByVal k1 As Integer, ByVal k2 As Integer, _
                     ByRef xmin As Single, ByRef xmax As Single, _
                      ByRef ymin As Single, ByRef ymax As Single)
        Dim i As Integer, j As Integer, k As Integer, l As Integer
        Dim kn As Integer = 0
        For k = k1 To k2
            If (KdrawElem(k) = 1) Then
                If (Nelecon(k) = 203) Then
                    For i = 1 To 3
                        j = NNelem(k, i)
                        l = KnumPR(j)
                        If (kn = 0) Then
                            kn = 1
                            xmin = X(l)
                            xmax = xmin
                            ymin = Y(l)
                            ymax = ymin
                        Else
                            If (X(l) < xmin) Then
                                xmin = X(l)
                            ElseIf (X(l) > xmax) Then
                                xmax = X(l)
                            End If
                            If (Y(l) < ymin) Then
                                ymin = Y(l)
                            ElseIf (Y(l) > ymax) Then
                                ymax = Y(l)
                            End If
                        End If
                    Next i
                ElseIf (Nelecon(k) = 204) Then
                    For i = 1 To 4
                        j = NNelem(k, i)
                        l = KnumPR(j)
                        If (kn = 0) Then
                            kn = 1
                            xmin = X(l)
                            xmax = xmin
                            ymin = Y(l)
                            ymax = ymin
                        Else
                            If (X(l) < xmin) Then
                                xmin = X(l)
                            ElseIf (X(l) > xmax) Then
                                xmax = X(l)
                            End If
                            If (Y(l) < ymin) Then
                                ymin = Y(l)
                            ElseIf (Y(l) > ymax) Then
                                ymax = Y(l)
                            End If
                        End If
                    Next i
                End If
            End If
        Next k
    End Sub
    ''' <summary>
    ''' Fills the polygon whose pixel corners are in Xdraw and Ydraw from 1 to ncount, copying them
    ''' into a zero-based Point array of whole pixels, and outlines it in black when kind is
    ''' positive.
    ''' </summary>
    Sub PaintExe(ByRef gr As System.Drawing.Graphics, _
                    ByVal ncount As Integer, _
                     ByVal colorx As Color, _
                      ByVal kind As Integer)
        Dim i As Integer
        Dim pnt(ncount - 1) As Point
        Dim Brush As New SolidBrush(colorx)
        For i = 1 To ncount
            pnt(i - 1).X = Xdraw(i)
            pnt(i - 1).Y = Ydraw(i)
        Next i
        gr.FillPolygon(Brush, pnt)
        If (kind > 0) Then
            gr.DrawPolygon(System.Drawing.Pens.Black, pnt)
        End If
        Brush.Dispose()
    End Sub
    ''' <summary>
    ''' Converts a model point to pixels in place: its distance from XaxisMin and YaxisMin times
    ''' XYscale, offset from Xlower, with y counted down from Yupper because pixel y grows downward.
    ''' With XYscale 60, Cfix 1, both minima 0, Xlower 20 and Yupper 380, the point (2, 3) becomes
    ''' (140, 200).
    ''' </summary>
    Sub XYCalc(ByRef xb As Single, ByRef yb As Single)
        Dim xm As Single, ym As Single
        xm = xb - XaxisMin
        ym = yb - YaxisMin
        If (Cfix < 1) Then
            xb = xm * XYscale + Xlower
            yb = Yupper - ym * XYscale * Cfix
        Else
            xb = xm * XYscale / Cfix + Xlower
            yb = Yupper - ym * XYscale
        End If
    End Sub
    ''' <summary>
    ''' Draws edges of drawn elements k1 to k2 that belong to one element only or part two fields,
    ''' while an edge shared by two elements of the same field is collapsed to zero length. ptable
    ''' keeps, per node index, pairs of neighbour index and field in columns kf and kf + 1, a zero
    ''' ending the list, and each edge is filed under its lower index.
    ''' </summary>
    Sub OutlineDraw(ByRef gr As System.Drawing.Graphics, ByVal k1 As Integer, ByVal k2 As Integer)
        Dim i As Integer, j As Integer, m As Integer, n As Integer, kf As Integer, iq As Integer, iring As Integer
        Dim kri As Integer, kre As Integer
        Dim ptable(Npoint, 100) As Integer
        Dim pen = New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim xt(Npoint), yt(Npoint) As Single
        pen.Width = 2.0F
        For i = 1 To Npoint
            For j = 1 To 100
                ptable(i, j) = 0
            Next j
        Next i
        For i = k1 To k2
            If (KdrawElem(i) = 1) Then
                iq = 3
                If (Nelecon(i) = 204) Then iq = 4
                ' Starting from the last node closes the loop, giving the edges last to first,
                ' first to second and so on.
                kri = KnumPR(NNelem(i, iq))
                For j = 1 To iq
                    kre = KnumPR(NNelem(i, j))
                    ' Ordering each pair as lower then higher index lets both elements sharing an
                    ' edge find the same entry.
                    If (kri - kre) < 0 Then
                        m = kri
                        n = kre
                    Else
                        m = kre
                        n = kri
                    End If
                    kf = 1
                    iring = 0
                    Do While (ptable(m, kf) > 0)
                        If (ptable(m, kf) = n) Then
                            If (ptable(m, kf + 1) = NNfield(i)) Then
                                ' Pointing the entry at m itself keeps the list unbroken, since a
                                ' zero would end it, while reducing this inner edge to a line of
                                ' zero length.
                                ptable(m, kf) = m
                                iring = 1
                            ElseIf (ptable(m, kf + 1) <> NNfield(i)) Then
                                iring = 1
                            End If
                        End If
                        kf += 2
                    Loop
                    If (iring = 0) Then
                        ptable(m, kf) = n
                        ptable(m, kf + 1) = NNfield(i)
                    End If
                    kri = kre
                Next j
            End If
        Next i
        ' Pixel positions for every node, through XYCalc as for the filled elements.
        For i = 1 To Npoint
            xt(i) = X(i)
            yt(i) = Y(i)
            XYCalc(xt(i), yt(i))
        Next i
        ' Every stored pair is drawn as a line from the node to its neighbour in the pixel
        ' positions computed above.
        For i = 1 To Npoint
            kf = 1
            Do While (ptable(i, kf) > 0)
                n = ptable(i, kf)
                gr.DrawLine(pen, xt(i), yt(i), xt(n), yt(n))
                kf = kf + 2
            Loop
        Next i
        pen.Dispose()
    End Sub
    ''' <summary>
    ''' Sets ic to 1 when (i1, i2) and (j1, j2) are the same pair in either order. The sign of (i1 -
    ''' i2) * (j1 - j2) tells whether they run the same way: for (3, 7) and (7, 3) it is -4 * 4 =
    ''' -16, so i1 is compared with j2 and i2 with j1, and ic becomes 1.
    ''' </summary>
    Sub Numcheck(ByRef ic As Integer, ByVal i1 As Integer, ByVal i2 As Integer, _
                 ByVal j1 As Integer, ByVal j2 As Integer)
        Dim xf, kp, kq As Integer
        ic = 0
        xf = (i1 - i2) * (j1 - j2)
        If (xf < 0) Then
            kp = j2
            kq = j1
        Else
            kp = j1
            kq = j2
        End If
        If (i1 = kp And i2 = kq) Then ic = 1
    End Sub
    ''' <summary>
    ''' Maps kdiv 0 to 511 onto a colour ramp in four bands of 128 chosen by Int(kdiv / 128): dark
    ''' blue (0, 0, 127) to (0, 95, 254), then from (0, 93, 255) toward green, green (0, 255, 0) to
    ''' (254, 255, 0), and yellow (255, 255, 0) to red (255, 1, 0). Fractional channels are rounded
    ''' when converted to Integer, and a kdiv outside 0 to 511 matches no case and leaves colorx as
    ''' passed in.
    ''' </summary>
    Sub ColorSet(ByVal kdiv As Integer, ByRef colorx As System.Drawing.Color)
        Dim kx As Integer
        Select Case Int(kdiv / 128)
            Case 3
                kx = kdiv - 384
                colorx = System.Drawing.Color.FromArgb(255, 255 - 2 * kx, 0)
            Case 2
                kx = kdiv - 256
                colorx = System.Drawing.Color.FromArgb(2 * kx, 255, 0)
            Case 1
                kx = kdiv - 128
                colorx = System.Drawing.Color.FromArgb(0, 93 + 1.25 * kx, 255 - 2 * kx)
            Case 0
                colorx = System.Drawing.Color.FromArgb(0, 0.75 * kdiv, 127 + kdiv)
        End Select
    End Sub
    ''' <summary>
    ''' Returns in tf1 and tf2 the lowest and highest value of the quantity chosen by Ksort, over
    ''' all QTableMax result sets and only for elements whose NNfield is listed in WorkTable; kk
    ''' records that the limits have been seeded.
    ''' </summary>
    Sub tValueCheck(ByRef tf1 As Single, ByRef tf2 As Single)
        Dim kp, kq, ks, kf, kk, ic, al As Integer
        kk = 0
        Select Case Ksort
            Case 0
                For kp = 1 To Nelem
                    ic = 0
                    For ks = 1 To WorkCount
                        If (WorkTable(ks) = NNfield(kp)) Then
                            ic = 1
                        End If
                    Next ks
                    If (ic = 1) Then
                        If (kk = 0) Then
                            kk = 1
                            tf1 = Eval(1, kp)
                            tf2 = tf1
                        End If
                        For kq = 1 To QTableMax
                            If (Eval(kq, kp) < tf1) Then tf1 = Eval(kq, kp)
                            If (Eval(kq, kp) > tf2) Then tf2 = Eval(kq, kp)
                        Next kq
                    End If
                Next kp
            Case 1
                For kp = 1 To Npoint
                Next kp
            ' Spreads the element value Bx onto nodes: each included element adds its value to
            ' each of its nodes and Gval is the sum over the count, so a node shared by two
            ' elements with Bx 2 and 4 gets 3. Cases 3 and 4 repeat this with By and Eval.
            Case 2
                ReDim Knumsort(Npoint)
                ReDim KKnumsort(QTableMax, Npoint)
                For kp = 1 To Nelem
                    ic = 0                          'change 2011.02.04
                    For ks = 1 To WorkCount
                        If (WorkTable(ks) = NNfield(kp)) Then
                            ic = 1
                        End If
                    Next ks
                    If (ic = 1) Then
                        If (Nelecon(kp) = 203) Then
                            kq = 3
                        ElseIf (Nelecon(kp) = 204) Then
                            kq = 4
                        End If
                        For ks = 1 To kq
                            kf = NNelem(kp, ks)
                            ' ic is reused as the node index once the field test is done; it is
                            ' reset for the next element.
                            ic = KnumPR(kf)
                            Knumsort(ic) = Knumsort(ic) + 1
                            For al = 1 To QTableMax                         '3rd-Mar-2011
                                KKnumsort(al, ic) = KKnumsort(al, ic) + Bx(al, kp)
                            Next al
                        Next ks
                    End If
                Next kp
                For al = 1 To QTableMax
                    For kp = 1 To Npoint
                        ' A node touched by no included element divides 0 by 0 and gets NaN, which
                        ' seeds no limit and never wins a comparison.
                        Gval(al, kp) = (KKnumsort(al, kp) / Knumsort(kp))
                        If (kk = 0 And Knumsort(kp) > 0) Then
                            kk = 1
                            tf1 = Gval(al, kp)
                            tf2 = tf1
                        Else
                            If (Gval(al, kp) < tf1) Then tf1 = Gval(al, kp)
                            If (Gval(al, kp) > tf2) Then tf2 = Gval(al, kp)
                        End If
                    Next kp
                Next al
            Case 3
                ReDim Knumsort(Npoint)
                ReDim KKnumsort(QTableMax, Npoint)
                For kp = 1 To Nelem
                    ic = 0                          'change 2011.02.04
                    For ks = 1 To WorkCount
                        If (WorkTable(ks) = NNfield(kp)) Then
                            ic = 1
                        End If
                    Next ks
                    If (ic = 1) Then
                        If (Nelecon(kp) = 203) Then
                            kq = 3
                        ElseIf (Nelecon(kp) = 204) Then
                            kq = 4
                        End If
                        For ks = 1 To kq
                            kf = NNelem(kp, ks)
                            ic = KnumPR(kf)
                            Knumsort(ic) = Knumsort(ic) + 1
                            For al = 1 To QTableMax
                                KKnumsort(al, ic) = KKnumsort(al, ic) + By(al, kp)
                            Next al
                        Next ks
                    End If
                Next kp
                For al = 1 To QTableMax
                    For kp = 1 To Npoint
                        Gval(al, kp) = (KKnumsort(al, kp) / Knumsort(kp))
                        If (kk = 0 And Knumsort(kp) > 0) Then
                            kk = 1
                            tf1 = Gval(al, kp)
                            tf2 = tf1
                        Else
                            If (Gval(al, kp) < tf1) Then tf1 = Gval(al, kp)
                            If (Gval(al, kp) > tf2) Then tf2 = Gval(al, kp)
                        End If
                    Next kp
                Next al
            Case 4
                ReDim Knumsort(Npoint)
                ReDim KKnumsort(QTableMax, Npoint)
                For kp = 1 To Nelem
                    ic = 0                          'change 2011.02.04
                    For ks = 1 To WorkCount
                        If (WorkTable(ks) = NNfield(kp)) Then
                            ic = 1
                        End If
                    Next ks
                    If (ic = 1) Then
                        If (Nelecon(kp) = 203) Then
                            kq = 3
                        ElseIf (Nelecon(kp) = 204) Then
                            kq = 4
                        End If
                        For ks = 1 To kq
                            kf = NNelem(kp, ks)
                            ic = KnumPR(kf)
                            Knumsort(ic) = Knumsort(ic) + 1
                            For al = 1 To QTableMax
                                KKnumsort(al, ic) = KKnumsort(al, ic) + Eval(al, kp)
                            Next al
                        Next ks
                    End If
                Next kp
                For al = 1 To QTableMax
                    For kp = 1 To Npoint
                        Gval(al, kp) = (KKnumsort(al, kp) / Knumsort(kp))
                        If (kk = 0 And Knumsort(kp) > 0) Then
                            kk = 1
                            tf1 = Gval(al, kp)
                            tf2 = tf1
                        Else
                            If (Gval(al, kp) < tf1) Then tf1 = Gval(al, kp)
                            If (Gval(al, kp) > tf2) Then tf2 = Gval(al, kp)
                        End If
                    Next kp
                Next al
            Case 5
            Case 6
                ' Copies temperatures into Gval transposed, time sample first, and ranges over all
                ' of TempTable; -300 is skipped for the minimum, and if TempTable(1, 1) holds it
                ' the first other value replaces it.
                tf1 = TempTable(1, 1)
                tf2 = TempTable(1, 1)
                For al = 1 To TempCount
                    For kp = 1 To Npoint
                        Gval(al, kp) = TempTable(kp, al)
                        For kq = 1 To TempCount
                            If (TempTable(kp, kq) <> -300 And (TempTable(kp, kq) < tf1 Or tf1 = -300)) Then tf1 = TempTable(kp, kq)
                            If (TempTable(kp, kq) > tf2) Then tf2 = TempTable(kp, kq)
                        Next kq
                    Next kp
                Next al
        End Select
    End Sub
    ''' <summary>
    ''' Turns both mouse points from pixels back into model coordinates in place, inverting XYCalc
    ''' with the same XYscale, Cfix, Xlower and Yupper: pixel (140, 200) under the example settings
    ''' given for XYCalc returns (2, 3). It has to run before ElemSearch, which compares the points
    ''' with X and Y.
    ''' </summary>
    Sub MouseCalc()
        Dim i As Integer
        Dim xb, yb, xm, ym As Single
        For i = 1 To 2
            xb = Xmouse(i)
            yb = Ymouse(i)
            If (Cfix < 1) Then
                xm = (xb - Xlower) / XYscale + XaxisMin
                ym = (Yupper - yb) / XYscale / Cfix + YaxisMin
            Else
                xm = Cfix * (xb - Xlower) / XYscale + XaxisMin
                ym = (Yupper - yb) / XYscale + YaxisMin
            End If
            Xmouse(i) = xm
            Ymouse(i) = ym
        Next i
    End Sub
    ''' <summary>
    ''' Keeps drawn only those drawn elements whose every node lies in the box spanned by the two
    ''' mouse points, hides the rest, and returns the first and last kept element numbers in k1 and
    ''' k2. The tests need Xmouse(1) &lt;= Xmouse(2) and Ymouse(2) &lt;= Ymouse(1), which a drag
    ''' from upper left to lower right on screen gives because pixel y is flipped.
    ''' </summary>
    Sub ElemSearch(ByRef k1 As Integer, ByRef k2 As Integer)
        Dim kp, kq, kp1 As Integer
        Dim kf As Integer = 0, ks As Integer = 0, xf1, xf2 As Single
        Dim Elemp(Nelem) As Integer
        Dim kr, Nnode As Integer   'Add 5th-Mar-2011
        Dim Nfirst, Nlast As Integer
        For kp = 1 To Nelem
            ' Elemp keeps the flags as they were so a selection that catches nothing can be
            ' undone.
            Elemp(kp) = KdrawElem(kp)
            If (KdrawElem(kp) > 0) Then  'Add 5th-Mar-2011
                If (Nelecon(kp) = 203) Then
                    Nnode = 3
                ElseIf (Nelecon(kp) = 204) Then
                    Nnode = 4
                End If
                For kq = 1 To Nnode
                    kp1 = NNelem(kp, kq)
                    kr = KnumPR(kp1)
                    xf1 = X(kr) - Xmouse(1)
                    xf2 = X(kr) - Xmouse(2)
                    If (xf1 >= 0 And xf2 <= 0) Then
                        xf1 = Y(kr) - Ymouse(2)
                        xf2 = Y(kr) - Ymouse(1)
                        If (xf1 >= 0 And xf2 <= 0) Then
                            ' An element counts only once its last node passes, since any failing
                            ' node exits the loop first.
                            If (kq = Nnode) Then
                                KdrawElem(kp) = 1  ' change 5th-Mar-2011
                                If (ks = 0) Then
                                    ks = 1
                                    Nfirst = kp
                                    Nlast = kp
                                Else
                                    If (kp < Nfirst) Then
                                        Nfirst = kp
                                    ElseIf (kp > Nlast) Then
                                        Nlast = kp
                                    End If
                                End If
                            End If
                        Else
                            KdrawElem(kp) = 0
                            Exit For
                        End If
                    Else
                        KdrawElem(kp) = 0
                        Exit For
                    End If
                Next kq
            End If
        Next kp
        k1 = Nfirst
        k2 = Nlast
        ' Nfirst starts at 0 and is set only when an element is kept, so k1 of 0 means nothing
        ' matched and every flag is restored.
        If (k1 = 0) Then
            For kq = 1 To Nelem
                KdrawElem(kq) = Elemp(kq)
            Next kq
        End If
    End Sub
End Module
