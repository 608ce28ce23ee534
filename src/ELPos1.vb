''' <summary>
''' This is the start screen: it reads the mesh file into ECCom and opens the result screen ELPos6.
''' </summary>
Public Class ELPos1

    Private Sub ELPos1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'フォーム開始：使用中のメッシュファイルと輪郭線の指定を表示する
        TextBox1.Text = Fm
        CheckBox1.Checked = (Koutline = 1)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '表示
        Dim dummy As Integer
        If TextBox1.Text = "" OrElse Not System.IO.File.Exists(TextBox1.Text) Then
            dummy = MsgBox("メッシュファイルがありません！", vbOKOnly, "操作エラー")
            Exit Sub
        End If
        Fm = TextBox1.Text
        InFiRe(Fm)
        If CheckBox1.Checked Then
            Koutline = 1
        Else
            Koutline = 0
        End If
        ' The next screen is opened before this one closes.
        Dim ff As Form = New ELPos6()
        ff.Show()
        Me.Close()
    End Sub

End Class
