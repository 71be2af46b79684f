''' <summary>
''' Asks mBoxAdd_Click (PrevWin) what to add. OK leaves 0 (box) or 1 (body) in pintAddBoxResult;
''' Cancel or closing leaves the caller's -1.
''' </summary>
Public Class AddSelectWin
    Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click
        If SelOpt1.Checked Then
            pintAddBoxResult = 1
        Else
            pintAddBoxResult = 0
        End If
        Me.Close()
    End Sub

    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click
        Me.Close()
    End Sub
End Class
