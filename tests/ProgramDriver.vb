Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test harness: runs MT2222 in this process as its Sub Main does, with the condition dialog
''' driven by a script, and answers the modal windows a user would answer (message boxes,
''' the save dialog, and forms a test registers with Answer).
''' </summary>
Public Module ProgramDriver

    ''' <summary>The answer of the next save dialog: a path, or Nothing for Cancel.</summary>
    Public SaveAs As String
    ''' <summary>Texts of the message boxes that appeared during the last RunProgram.</summary>
    Public ReadOnly Messages As New List(Of String)

    Private ReadOnly mAnswers As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly mHandled As New List(Of Form)
    Private mIniBackup As String

    Public ReadOnly Property IniFolder As String
        Get
            Return IO.Path.Combine(Application.StartupPath, "INI")
        End Get
    End Property

    Public ReadOnly Property ScreenDefinitionFile As String
        Get
            Return IO.Path.Combine(IniFolder, "MT2222_客層売上詳細表.xml")
        End Get
    End Property

    Public ReadOnly Property SettingsFile As String
        Get
            Return IO.Path.Combine(IniFolder, "初期設定.xml")
        End Get
    End Property

    Public ReadOnly ShiftJis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Puts the settings file back as shipped and removes the screen definition, so the
    ''' program writes its defaults on the next start.
    ''' </summary>
    Public Sub RestoreIni()
        If mIniBackup Is Nothing Then
            mIniBackup = IO.File.ReadAllText(SettingsFile, ShiftJis)
        End If
        IO.File.WriteAllText(SettingsFile, mIniBackup, ShiftJis)
        IO.File.Delete(ScreenDefinitionFile)
    End Sub

    ''' <summary>
    ''' Edits the screen definition file (written with its defaults first if it is missing).
    ''' </summary>
    Public Sub EditScreenDefinition(ByVal edit As Func(Of String, String))
        If Not IO.File.Exists(ScreenDefinitionFile) Then
            RunProgram(Nothing)
        End If
        IO.File.WriteAllText(ScreenDefinitionFile, edit(IO.File.ReadAllText(ScreenDefinitionFile, ShiftJis)), ShiftJis)
    End Sub

    ''' <summary>
    ''' Runs the next form of type T that opens through action (for example to fill and close it).
    ''' </summary>
    Public Sub Answer(Of T As Form)(ByVal action As Action(Of T))
        mAnswers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) action(CType(f, T))))
    End Sub

    ''' <summary>
    ''' Starts the program as Sub Main does (strCommand stands in for its command line) and runs
    ''' script on the condition dialog once it is shown; presses F1 afterwards if the program
    ''' is still open. Exceptions of the script are thrown here.
    ''' </summary>
    Public Sub RunProgram(ByVal script As Action(Of Frmプリント範囲.mFrmプリント範囲), Optional ByVal strCommand As String = "")
        Dim objError As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Try
                                         objError = fncRun(script, strCommand)
                                     Catch ex As Exception
                                         objError = ex
                                     End Try
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
        mAnswers.Clear()
        If objError IsNot Nothing Then
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(objError).Throw()
        End If
    End Sub

    Private Function fncRun(ByVal script As Action(Of Frmプリント範囲.mFrmプリント範囲), ByVal strCommand As String) As Exception
        Dim objError As Exception = Nothing
        Messages.Clear()
        mHandled.Clear()
        ' A fresh start of the process: the module's definition arrays as declared.
        ReDim gudt項目Data(23), gudtCommandData(5), gudtチェックボックス項目Data(2), gudtラジオボックス項目Data(3), gudt帳票ヘッダー項目Data(4)
        gintRbnFlag2 = 0
        subObject_Create()
        Dim frm As New mFrmMT2222
        Dim dlg As Frmプリント範囲.mFrmプリント範囲 = gFrmプリント範囲
        ' The program's own command-line conversion, with strCommand in place of the process's.
        AddHandler frm.Load, Sub()
                                 frm.GetType().GetMethod("subＣｏｍｍａｎｄ項目定義変換処理", BindingFlags.NonPublic Or BindingFlags.Instance) _
                                    .Invoke(frm, New Object() {Split(strCommand, ",")})
                             End Sub
        AddHandler dlg.Shown, Sub()
                                  dlg.BeginInvoke(New MethodInvoker(
                                      Sub()
                                          Try
                                              If script IsNot Nothing Then script(dlg)
                                          Catch ex As Exception
                                              objError = ex
                                          End Try
                                          If Not dlg.IsDisposed AndAlso dlg.Visible Then PressKey(dlg, Keys.F1)
                                      End Sub))
                              End Sub
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        Dim dtmLimit As Date = Now.AddSeconds(90)
        AddHandler timer.Tick, Sub()
                                   subAnswer()
                                   If Now > dtmLimit Then
                                       objError = If(objError, New TimeoutException("the program did not end"))
                                       For Each f As Form In fncOpenForms()
                                           f.Close()
                                       Next
                                   End If
                               End Sub
        timer.Start()
        Try
            Application.Run(frm)
        Catch ex As Exception
            objError = If(objError, ex)
        End Try
        timer.Stop()
        Return objError
    End Function

    Private Function fncOpenForms() As List(Of Form)
        Dim lst As New List(Of Form)
        For Each f As Form In Application.OpenForms
            lst.Add(f)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Answers the modal windows that are open: message boxes are read and closed, the save
    ''' dialog gets SaveAs, registered forms get their action.
    ''' </summary>
    Private Sub subAnswer()
        For Each f As Form In fncOpenForms()
            If mHandled.Contains(f) OrElse Not f.Visible Then Continue For
            Select Case f.GetType().FullName
                Case "System.Windows.Forms.MessageBox+MessageBoxForm"
                    mHandled.Add(f)
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    f.Close()
                Case "System.Windows.Forms.CommonDialog+DialogForm"
                    mHandled.Add(f)
                    If SaveAs Is Nothing Then
                        CType(f.CancelButton, Button).PerformClick()
                    Else
                        For Each c As Control In f.Controls
                            Dim cbo = TryCast(c, ComboBox)
                            If cbo IsNot Nothing AndAlso cbo.DropDownStyle = ComboBoxStyle.DropDown AndAlso Not c.GetType().Name.StartsWith("Dir") Then
                                cbo.Text = SaveAs
                            End If
                        Next
                        ' Pressed after this tick, so a box the dialog raises is answered by the next one.
                        f.BeginInvoke(New MethodInvoker(AddressOf CType(f.AcceptButton, Button).PerformClick))
                    End If
                Case Else
                    Dim i As Integer = mAnswers.FindIndex(Function(a) a.Key.IsInstanceOfType(f))
                    If i >= 0 Then
                        mHandled.Add(f)
                        Dim action = mAnswers(i).Value
                        mAnswers.RemoveAt(i)
                        action(f)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Presses a key on the dialog as the keyboard does (Keys.F8, Keys.F1 Or Keys.Shift, …).
    ''' </summary>
    Public Sub PressKey(ByVal dlg As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(dlg, New Object() {New KeyEventArgs(key)})
    End Sub

    ''' <summary>Runs xdotool on the test run's display and returns what it printed.</summary>
    Public Function fncXdotool(ByVal strArgs As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("timeout", "30 xdotool " & strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim strOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strOut.Trim()
        End Using
    End Function

    ''' <summary>
    ''' Gives a form the display's keyboard focus, as a person's click does where a window
    ''' manager runs, and waits until it is the active form.
    ''' </summary>
    Public Sub FocusForm(ByVal frm As Form)
        fncXdotool("windowfocus --sync " & frm.Handle.ToString())
        Dim dtmLimit As Date = Now.AddSeconds(10)
        While Form.ActiveForm IsNot frm AndAlso Now < dtmLimit
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Types text into a box and moves the focus on, so its leave check runs.
    ''' </summary>
    Public Sub EnterText(ByVal box As TextBox, ByVal strText As String)
        box.Focus()
        box.Text = strText
        box.FindForm().SelectNextControl(box, True, True, True, True)
    End Sub

#Region "Database"
    Private Function fncConnection() As Npgsql.NpgsqlConnection
        Dim strIni As String = IO.File.ReadAllText(SettingsFile, ShiftJis)
        Dim strCnn As String = Text.RegularExpressions.Regex.Match(strIni, "<Xmlオラクル>(.*?)</Xmlオラクル>").Groups(1).Value
        Dim cnn As New Npgsql.NpgsqlConnection(strCnn)
        cnn.Open()
        Return cnn
    End Function

    ''' <summary>Runs SQL on the stand-in database; values bind to @p0, @p1, ….</summary>
    Public Sub Sql(ByVal strSql As String, ParamArray values() As Object)
        Using cnn = fncConnection(), cmd As New Npgsql.NpgsqlCommand(strSql, cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Empties the sales and customer-count tables.</summary>
    Public Sub ResetSales()
        Sql("TRUNCATE urtzm, kyaku")
    End Sub
#End Region

End Module

''' <summary>
''' Base of the test classes that start the program: each test starts from the shipped settings
''' and the default screen definition.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected Sub New()
        RestoreIni()
        SaveAs = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RestoreIni()
    End Sub
End Class
