'//=====================================================================================
'// Stand-in for the function-key bar control (cntFP) of the suite's shared print-range
'// dialog: message line, progress bar and the F1-F12 / Shift+F1-F12 keys.
'//=====================================================================================
Namespace Frmプリント範囲

    ''' <summary>
    ''' ファンクションキー部
    ''' </summary>
    Public Class cntFP
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' キーがクリックされた（キー番号 1～24）
        ''' </summary>
        Public Event mcntFP_Click(ByVal intKey As Integer)

        Public mcntFPintF_FUNC(24) As Boolean                   '有効無効
        Public mcntFPstrL_NAME(24) As String                    'キー名(F1 など)
        Public mcntFPstrB_NAME(24) As String                    '機能名
        Public mcntFPcolBColor(24) As System.Drawing.Color
        Public mcntFPcolFColor(24) As System.Drawing.Color
        Public mcntFPstrMsg As String                           'メッセージ
        Public mcntFPintPbar(1) As Integer                      '0:最大値 1:現在値

        Private mlblMsg As New Label
        Private mpbar As New ProgressBar
        Private mlblKey(24) As Label

        Public Sub New()
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mlblMsg.BackColor = Color.White
            mlblMsg.ForeColor = Color.Black
            For intI As Integer = 1 To 24
                mlblKey(intI) = New Label
                mlblKey(intI).Tag = intI
                mlblKey(intI).BorderStyle = BorderStyle.FixedSingle
                mlblKey(intI).TextAlign = ContentAlignment.MiddleCenter
                AddHandler mlblKey(intI).Click, AddressOf lblKey_Click
            Next
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbar)
            For intI As Integer = 1 To 24
                Me.Controls.Add(mlblKey(intI))
            Next
            Me.Height = 112
            mcntFP_Init()
        End Sub

        ''' <summary>
        ''' キー定義・メッセージ・プログレスバーを消去する
        ''' </summary>
        Public Sub mcntFP_Init()
            ReDim mcntFPintF_FUNC(24)
            ReDim mcntFPstrL_NAME(24)
            ReDim mcntFPstrB_NAME(24)
            ReDim mcntFPcolBColor(24)
            ReDim mcntFPcolFColor(24)
            ReDim mcntFPintPbar(1)
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>
        ''' 表示する（1:キー 5:メッセージ 6:プログレスバー）
        ''' </summary>
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Select Case intNo
                Case 1
                    For intI As Integer = 1 To 24
                        subKey_Disp(intI)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg & ""
                    mlblMsg.Refresh()
                Case 6
                    mpbar.Maximum = Math.Max(1, mcntFPintPbar(0))
                    mpbar.Value = Math.Min(Math.Max(0, mcntFPintPbar(1)), mpbar.Maximum)
                    mpbar.Refresh()
            End Select
        End Sub

        Private Sub subKey_Disp(ByVal intI As Integer)
            Dim strL As String = Trim(mcntFPstrL_NAME(intI) & "")
            With mlblKey(intI)
                If strL = "" Then
                    .Text = ""
                    .BackColor = Color.Gainsboro
                    Exit Sub
                End If
                ' 13～24 は Shift+F1～F12
                If intI > 12 Then
                    strL = "Shift+" & strL
                End If
                .Text = strL & vbCrLf & mcntFPstrB_NAME(intI)
                If mcntFPintF_FUNC(intI) Then
                    .BackColor = If(mcntFPcolBColor(intI).IsEmpty, Color.White, mcntFPcolBColor(intI))
                    .ForeColor = If(mcntFPcolFColor(intI).IsEmpty, Color.Black, mcntFPcolFColor(intI))
                Else
                    .BackColor = Color.Gainsboro
                    .ForeColor = Color.DarkGray
                End If
            End With
        End Sub

        Private Sub lblKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim intKey As Integer = CInt(CType(sender, Label).Tag)
            If mcntFPintF_FUNC(intKey) Then
                RaiseEvent mcntFP_Click(intKey)
            End If
        End Sub

        ''' <summary>
        ''' メッセージ行と２段のキー（４個ごとに間隔）を並べる
        ''' </summary>
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim intW As Integer = (Me.Width - 8 - 2 * 8) \ 12
            mlblMsg.SetBounds(4, 4, Me.Width - 180, 24)
            mpbar.SetBounds(Me.Width - 170, 6, 166, 20)
            For intI As Integer = 1 To 24
                Dim intCol As Integer = (intI - 1) Mod 12
                Dim intRow As Integer = (intI - 1) \ 12
                mlblKey(intI).SetBounds(4 + intCol * intW + (intCol \ 4) * 8, 32 + intRow * 39, intW - 2, 37)
            Next
        End Sub

    End Class

End Namespace
