''' <summary>
''' The condition dialog as the program drives it: layout and presets, the leave check with
''' message 17, F3 中止, Shift+F1 担当者 and the free selection of flag 10/11 items.
''' </summary>
Public Class DialogTests
    Inherits ProgramTest

    ''' <summary>
    ''' Each row pairs the command argument handed to RunProgram with the 1-based number of the
    ''' period button expected to be checked: "3" picks rbn2_3, while an empty or non-numeric
    ''' argument leaves rbn2_6.
    ''' </summary>
    <Theory>
    <InlineData("3", 3)>
    <InlineData("", 6)>
    <InlineData("abc", 6)>
    Public Sub LayoutAndPresets_PeriodFromCommand(ByVal strCommand As String, ByVal intPeriod As Integer)
        Dim intChecked As Integer
        Dim blnShown, blnHidden, blnStores As Boolean
        Dim strStore, strDate As String
        RunProgram(Sub(dlg)
                       ' FindIndex gives -1 when no button is checked, so the +1 turns that into
                       ' 0, which matches no expected value; the first button gives 1.
                       intChecked = Array.FindIndex({dlg.rbn2_1, dlg.rbn2_2, dlg.rbn2_3, dlg.rbn2_4, dlg.rbn2_5, dlg.rbn2_6}, Function(r) r.Checked) + 1
                       blnShown = dlg.txt店舗To.Visible AndAlso dlg.txtレポートTo.Visible AndAlso Not dlg.txt日付To.Visible
                       blnHidden = Not dlg.txt大分類From.Visible
                       blnStores = dlg.chk1_1.Checked AndAlso dlg.chk1_2.Checked
                       strStore = dlg.txt店舗From.Text & "-" & dlg.txt店舗To.Text
                       strDate = dlg.txt日付From.Text
                   End Sub, strCommand)
        Assert.Equal(intPeriod, intChecked)
        Assert.True(blnShown AndAlso blnHidden AndAlso blnStores)
        Assert.Equal("0-99999", strStore)
        ' The escaped slash in the format forces a literal "/" whatever the culture's date
        ' separator, so today reads e.g. 2024/03/05.
        Assert.Equal(Now.ToString("yyyy\/MM\/dd"), strDate)
    End Sub

    <Fact>
    Public Sub InvalidBox_BlocksOutputWithMessage17_AndF3RestoresInitialValues()
        Dim blnErr, blnErrAfterF3 As Boolean
        Dim strMemo, strMsg, strStore As String
        RunProgram(Sub(dlg)
                       ' The test expects this value to set mblnERR_On and to swap the panel
                       ' message for item 1's trimmed memo.
                       EnterText(dlg.txt店舗To, "123456")
                       blnErr = dlg.mblnERR_On
                       strMemo = dlg.CntFP.mcntFPstrMsg
                       PressKey(dlg, Keys.F8)
                       strMsg = dlg.CntFP.mcntFPstrMsg
                       ' F8 must leave the error text in the panel and add nothing to Messages; F3
                       ' must then clear the flag and put back the 0-99999 range.
                       PressKey(dlg, Keys.F3)
                       blnErrAfterF3 = dlg.mblnERR_On
                       strStore = dlg.txt店舗From.Text & "-" & dlg.txt店舗To.Text
                   End Sub)
        Assert.True(blnErr)
        Assert.Equal(gudt項目Data(1).mstrMemo1.Trim, strMemo)
        Assert.Equal("入力内容に誤りがあります。確認してください。", strMsg)
        Assert.Empty(Messages)
        Assert.False(blnErrAfterF3)
        Assert.Equal("0-99999", strStore)
    End Sub

    <Fact>
    Public Sub ShiftF1_ChangesStaff_AndF1SavesIt()
        Dim strHeader As String = Nothing
        ' The handler runs when the staff input form is shown. It types 42 and confirms, and the
        ' header slot 8 is expected to show it zero-padded to five digits.
        Answer(Of Frmプリント範囲.mFrm担当者入力)(Sub(f)
                                                   f.txt担当者.Text = "42"
                                                   f.btnOK.PerformClick()
                                               End Sub)
        RunProgram(Sub(dlg)
                       PressKey(dlg, Keys.F1 Or Keys.Shift)
                       strHeader = dlg.CntHP.mcntHP_NAME(8)
                   End Sub)
        Assert.Equal("00042", strHeader)
        ' The settings file is read as Shift_JIS, the encoding mclsCommDB.psb共通終了 writes with.
        Assert.Contains("<Xml担当者>00042</Xml担当者>", IO.File.ReadAllText(SettingsFile, ShiftJis))
    End Sub

    <Fact>
    Public Sub FreeSelection_EnteringStoreBoxOpensChecklist_KeepsTicks()
        ' The only change is the store line's 0001 field to 0010. The checklist the test expects
        ' comes from that edit alone.
        EditScreenDefinition(Function(s) s.Replace("店舗コード*:   ,0001,", "店舗コード*:   ,0010,"))
        Answer(Of Frmプリント範囲.mFrm店舗選択)(Sub(f)
                                                 For Each c As Control In f.Controls
                                                     If TypeOf c Is CheckedListBox Then
                                                         ' FindString matches by prefix and returns the first
                                                         ' item starting with "2". If no item starts with
                                                         ' "2", the index is -1 and SetItemChecked throws.
                                                         CType(c, CheckedListBox).SetItemChecked(CType(c, CheckedListBox).FindString("2"), False)
                                                     End If
                                                 Next
                                                 CType(f.AcceptButton, Button).PerformClick()
                                             End Sub)
        Dim strTicks As String = ""
        RunProgram(Sub(dlg)
                       ' Focus goes elsewhere first, so that moving it to the store box is a real
                       ' entry. DoEvents then lets the pending messages, including the checklist,
                       ' run before the ticks are read.
                       dlg.txt年月From.Focus()
                       dlg.txt店舗From.Focus()
                       Application.DoEvents()
                       For i As Integer = 0 To dlg.gFrm店舗選択.mintTenpo_Max - 1
                           strTicks &= dlg.gFrm店舗選択.mudtTENPO_SET(i).intCd & "=" & dlg.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL & " "
                       Next
                   End Sub)
        ' Store 1 keeps its tick and store 2 keeps the untick from the handler. The trailing space
        ' comes from the concatenation.
        Assert.Equal("1=True 2=False ", strTicks)
    End Sub

End Class
