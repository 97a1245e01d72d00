''' <summary>
''' Shift+F5 設定: the report printer, chosen from the installed printers (the cups-pdf queue "PDF"
''' of stubs/printer/setup.sh), kept in the screen definition.
''' </summary>
Public Class SettingTests
    Inherits ProgramTest

    ''' <summary>Presses Shift+F5 with the dialog answered by pressing OK or Cancel on "PDF".</summary>
    Private Shared Function fncChoosePdf(ByVal dlg As Frmプリント範囲.mFrmプリント範囲, ByVal blnOK As Boolean) As List(Of String)
        Dim lstPrinters As New List(Of String)
        ' The action is registered before the key press and runs once, when the settings form
        ' opens; it records the listed printers, then picks PDF and closes with OK or Cancel.
        Answer(Of FrmMT2222_設定)(Sub(f)
                                     For Each o As Object In f.lstプリンター.Items
                                         lstPrinters.Add(CStr(o))
                                     Next
                                     f.lstプリンター.SelectedItem = "PDF"
                                     If blnOK Then f.btnOK.PerformClick() Else f.btnCancel.PerformClick()
                                 End Sub)
        ' Shift+F5 is passed as one key value with the modifier flag set.
        PressKey(dlg, Keys.F5 Or Keys.Shift)
        Return lstPrinters
    End Function

    <Fact>
    Public Sub ChosenPrinter_IsSavedAndShown_AndReadBackAfterRestart()
        Dim lstPrinters As List(Of String) = Nothing
        Dim strHeader As String = Nothing
        RunProgram(Sub(dlg)
                       lstPrinters = fncChoosePdf(dlg, True)
                       ' Index 11 of the header names is where the chosen printer shows.
                       strHeader = dlg.CntHP.mcntHP_NAME(11)
                   End Sub)
        Assert.Contains("PDF", lstPrinters)
        Assert.Equal("PDF", strHeader)
        Assert.Contains("<Xmlプリンター>PDF</Xmlプリンター>", IO.File.ReadAllText(ScreenDefinitionFile, ShiftJis))

        Dim strPrinterNm As String = Nothing
        ' A second run starts the program afresh, so PDF here can only come from the saved screen
        ' definition.
        RunProgram(Sub(dlg)
                       strHeader = dlg.CntHP.mcntHP_NAME(11)
                       strPrinterNm = gstrPrinterNm
                   End Sub)
        Assert.Equal("PDF", strHeader)
        Assert.Equal("PDF", strPrinterNm)
    End Sub

    <Fact>
    Public Sub Cancel_ChangesNothing()
        Dim strBefore As String = Nothing
        Dim lstPrinters As List(Of String) = Nothing
        Dim strHeader As String = Nothing
        RunProgram(Sub(dlg)
                       ' Read inside the run, after start-up has written the default definition,
                       ' so the comparison covers only what Cancel might write.
                       strBefore = IO.File.ReadAllText(ScreenDefinitionFile, ShiftJis)
                       lstPrinters = fncChoosePdf(dlg, False)
                       strHeader = dlg.CntHP.mcntHP_NAME(11)
                   End Sub)
        Assert.Contains("PDF", lstPrinters)
        Assert.Equal(strBefore, IO.File.ReadAllText(ScreenDefinitionFile, ShiftJis))
        ' With the default definition no printer name is shown, and Cancel leaves it so.
        Assert.Null(strHeader)
    End Sub
End Class
