''' <summary>
''' This is the title change screen. It edits TitlMesh and goes back to the screen that
''' TitleChangeFlg names.
''' </summary>
Public Class ELPos7

    Private Sub ELPos7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'フォーム開始
        TextBox1.Text = TitlMesh
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '変更
        TitlMesh = TextBox1.Text
        ReturnScreen()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '戻る（タイトルは変更しない）
        ReturnScreen()
    End Sub

    ''' <summary>
    ''' Opens the screen that TitleChangeFlg names (6: ELPos6), then closes this one.
    ''' </summary>
    Private Sub ReturnScreen()
        Dim ff As Form
        Select Case TitleChangeFlg
            Case 6
                ff = New ELPos6()
                ff.Show()
        End Select
        Me.Close()
    End Sub

End Class
