Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 条件設定（プリンター）
''' インストール済みのプリンターから帳票のプリンターを選び、画面定義ファイルの Xmlプリンター に保存する
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class FrmMT2222_設定
    Inherits System.Windows.Forms.Form

#Region "クラス内で使用するメンバー"
    Private components As System.ComponentModel.IContainer

    Public WithEvents lstプリンター As System.Windows.Forms.ListBox
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' 画面定義ファイルは mFrmMT2222 と同じく Shift_JIS の XmlData
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = _
    System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' One serializer reads and rewrites the whole XmlData structure, so the settings read from the
    ''' definition file are written back together with the changed printer.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(mFrmMT2222.XmlData))
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstプリンター = New System.Windows.Forms.ListBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lstプリンター
        '
        Me.lstプリンター.Location = New System.Drawing.Point(12, 12)
        Me.lstプリンター.Name = "lstプリンター"
        Me.lstプリンター.Size = New System.Drawing.Size(360, 160)
        Me.lstプリンター.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(216, 184)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(297, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        '
        'FrmMT2222_設定
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 221)
        Me.Controls.Add(Me.lstプリンター)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMT2222_設定"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "プリンター設定"
        Me.ResumeLayout(False)

    End Sub

#Region "初期表示"
    ''' <summary>
    ''' インストール済みのプリンターを並べ、現在のプリンター（gstrPrinterNm）を選ぶ
    ''' </summary>
    Private Sub FrmMT2222_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            lstプリンター.Items.Add(strPrinter)
        Next
        ' Appending "" turns a Nothing name into an empty string. A name that is not among the
        ' installed printers gives IndexOf -1, which leaves the list with nothing selected.
        lstプリンター.SelectedIndex = lstプリンター.Items.IndexOf(gstrPrinterNm & "")
    End Sub
#End Region

#Region "確定"
    ''' <summary>
    ''' 選んだプリンターを画面定義ファイルの Xmlプリンター に書き戻し、gstrPrinterNm とヘッダーに反映する
    ''' （キャンセルでは何も変えない）
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFile As String
        Dim udtXml As mFrmMT2222.XmlData

        ' With no selection nothing is saved, but the dialog still closes because btnOK carries
        ' DialogResult.OK.
        If lstプリンター.SelectedIndex < 0 Then
            Exit Sub
        End If

        '画面定義ファイルを読み、プリンターだけ変えて書き戻す
        strFile = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        ' The reader is closed by Using before the StreamWriter reopens the same path. If the file
        ' is missing or does not deserialize, this throws before anything is written.
        Using sr As New StreamReader(strFile, Shift_JIS)
            udtXml = CType(serializer.Deserialize(sr), mFrmMT2222.XmlData)
        End Using
        udtXml.Xmlプリンター = CStr(lstプリンター.SelectedItem)
        ' False overwrites the file rather than appending.
        Using sw As New StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, udtXml)
        End Using

        ' The global and the header change only after the file has been written.
        gstrPrinterNm = udtXml.Xmlプリンター
        With gFrmプリント範囲.CntHP
            ' Header slot 11 takes the printer name, and mcntHP_Disp redraws the header with it.
            .mcntHP_NAME(11) = gstrPrinterNm
            .mcntHP_Disp()
        End With
    End Sub
#End Region

End Class
