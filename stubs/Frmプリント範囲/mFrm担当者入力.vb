'//=====================================================================================
'// Stand-in for the staff-number entry of the suite's shared print-range dialog
'// (Shift+F1 担当者): a small modal form asking for a staff number 1-99999.
'//=====================================================================================
Namespace Frmプリント範囲

    ''' <summary>
    ''' 担当者入力
    ''' </summary>
    Public Class mFrm担当者入力
        Inherits System.Windows.Forms.Form

        Public mlng担当者 As Long                               '入力された担当者
        Public txt担当者 As New NnsTextBox.NnsTextBox
        Public btnOK As New Button
        Public btnCancel As New Button
        Private mlblMsg As New Label

        Public Sub New()
            Me.Text = "担当者"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(300, 120)
            Dim lbl As New Label
            lbl.SetBounds(12, 16, 110, 20)
            lbl.Text = "担当者番号:"
            txt担当者.SetBounds(124, 12, 70, 22)
            txt担当者.MaxLength = 5
            mlblMsg.SetBounds(12, 46, 280, 20)
            mlblMsg.ForeColor = Color.Red
            btnOK.SetBounds(124, 80, 80, 28)
            btnOK.Text = "OK"
            btnCancel.SetBounds(210, 80, 80, 28)
            btnCancel.Text = "キャンセル"
            btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {lbl, txt担当者, mlblMsg, btnOK, btnCancel})
            AddHandler btnOK.Click, AddressOf btnOK_Click
        End Sub

        ''' <summary>
        ''' 1～99999 の時だけ閉じる
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim lng担当者 As Long
            If Long.TryParse(txt担当者.Text.Trim, lng担当者) AndAlso lng担当者 >= 1 AndAlso lng担当者 <= 99999 Then
                mlng担当者 = lng担当者
                Me.DialogResult = DialogResult.OK
            Else
                mlblMsg.Text = "担当者番号は 1～99999 で入力してください。"
                txt担当者.Focus()
            End If
        End Sub

    End Class

End Namespace
