Imports System.IO

''' <summary>
''' ECCom's result and temperature readers and the range routine, on files written in their formats
''' over a mesh of three elements: a quad of field 1, triangles of fields 2 and 3.
''' </summary>
Public Class ResultTests
    Implements IDisposable

    Private ReadOnly files As New List(Of String)

    Public Sub New()
        InFiRe(Write("MSIZ", "3 6 3 0", "TITL", "small", "GRID",
                     "10 0 0 0", "20 1 0 0", "30 1 1 0", "40 0 1 0", "50 2 0 0", "60 2 1 0", "0",
                     "CONC", "1 204 1 10 20 30 40 0", "2 203 2 20 50 30 0", "3 203 3 50 60 30 0", "0"))
        KnumComp()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        files.ForEach(AddressOf File.Delete)
    End Sub

    Private Function Write(ParamArray lines() As String) As String
        Dim name = Path.GetTempFileName()
        File.WriteAllLines(name, lines)
        files.Add(name)
        Return name
    End Function

    ''' <summary>Two result sets, each a GVAL block then an EVAL block (element, Bx, By, dropped, Eval, Pval).</summary>
    Private Sub ReadResults()
        ReFiRe(Write("results", "2 0", "TITL", "結果", "GVAL", "30 7.5", "0",
                     "EVAL", "1 0.1 0.2 0 6.0 1.5", "2 0.3 0.4 0 5.5 2.5", "3 0.5 0.6 0 100 3.5", "0 0 0 0 0 0",
                     "GVAL", "30 9.5", "0",
                     "EVAL", "1 1.1 1.2 0 8.0 4.5", "2 1.3 1.4 0 7.0 5.5", "3 1.5 1.6 0 -100 6.5", "0 0 0 0 0 0",
                     "END"))
    End Sub

    ''' <summary>Two step rows of one stored step each; fields 1 and 2 are coupled.</summary>
    Private Sub ReadTemperatures()
        ReFiReTemp(Write("Temp", "2 2 1 2", "Step", "10 0.5 10", "10 1.0 10", "Table",
                         "1 -300 20", "2 15 21", "3 16 22", "4 17 23", "5 18 24", "6 19 40", "0", "0"))
    End Sub

    <Fact>
    Public Sub ResultFileFillsEverySet()
        ReadResults()
        Assert.Equal(2, QTableMax)
        Assert.Equal("結果", TitlPst)
        Assert.Equal(6.0F, Eval(1, 1))
        Assert.Equal(7.0F, Eval(2, 2))
        Assert.Equal(0.3F, Bx(1, 2))
        Assert.Equal(1.6F, By(2, 3))
        Assert.Equal(5.5F, Pval(2))
        Assert.Equal(7.5F, GGval(1, KnumPR(30)))
        Assert.Equal(9.5F, GGval(2, 3))
    End Sub

    <Fact>
    Public Sub TemperatureFileCountsStoredStepsAndFillsTheTable()
        ReadTemperatures()
        Assert.Equal(2, TempCount)
        Assert.Equal(New Integer() {0, 1, 2}, WorkTable)
        Assert.Equal(21.0, TempTable(2, 2))
    End Sub

    <Fact>
    Public Sub RangesCoverEverySetOfTheCoupledFields()
        ReadResults()
        ReadTemperatures()
        Dim tf1, tf2 As Single

        ' Element values of fields 1 and 2: the first element holds the maximum, field 3 is left out.
        Ksort = 0
        tValueCheck(tf1, tf2)
        Assert.Equal(5.5F, tf1)
        Assert.Equal(8.0F, tf2)

        ' Node 30 is shared by elements 1 and 2 (Bx 0.1 and 0.3 in set 1).
        Ksort = 2
        tValueCheck(tf1, tf2)
        Assert.Equal(0.2F, Gval(1, KnumPR(30)), 5)

        ' With field 2 alone coupled, node 10 (index 1, field 1 only) has no mean and seeds no limit.
        WorkCount = 1
        WorkTable = {0, 2}
        tValueCheck(tf1, tf2)
        Assert.Equal(0.3F, tf1)
        Assert.Equal(1.3F, tf2)

        Ksort = 6
        tValueCheck(tf1, tf2)
        Assert.Equal(15.0F, tf1)
        Assert.Equal(40.0F, tf2)
        Assert.Equal(24.0F, Gval(2, 5))
    End Sub

    <Fact>
    Public Sub NumberHelpersFollowTheirExamples()
        Dim tf As Single = 3.14159F
        Rounding(1, 2, tf)
        Assert.Equal(3.15F, tf, 5)
        tf = 3.14159F
        Rounding(0, 2, tf)
        Assert.Equal(3.14F, tf, 5)
        tf = -1.234F
        Rounding(0, 2, tf)
        Assert.Equal(-1.24F, tf, 5)
        tf = 3.0F
        Rounding(1, 2, tf)
        Assert.Equal(3.0F, tf)

        Dim figure As Integer
        Minfigure(0.034F, figure)
        Assert.Equal(3, figure)
        Minfigure(12.0F, figure)
        Assert.Equal(1, figure)

        Dim ic As Integer
        Numcheck(ic, 3, 7, 7, 3)
        Assert.Equal(1, ic)
        Numcheck(ic, 3, 7, 3, 7)
        Assert.Equal(1, ic)
        Numcheck(ic, 3, 7, 3, 8)
        Assert.Equal(0, ic)
    End Sub
End Class
