'//=====================================================================================
'// Stand-in for the suite's common database class (clsCommDB): the settings file under
'// INI, the database connection (PostgreSQL in place of the Oracle server), the
'// database clock, the message table and the CSV/PDF save dialog and writer.
'//=====================================================================================
Imports Npgsql

Namespace clsCommDB

    ''' <summary>
    ''' 初期設定ファイル（INI\初期設定.xml）の内容
    ''' </summary>
    Public Class XmlSetup
        Public Xml会社 As String = "1"
        Public Xml店舗 As String = "1"
        Public Xml名称 As String = ""
        Public Xml端末 As String = "1"
        Public Xml端末名称 As String = ""
        Public Xml担当者 As String = "00001"
        Public Xml複数起動 As String = "0"
        Public Xmlオラクル As String = ""
        Public XmlCSV_READ_PATH As String = ""
        Public XmlCSV_READ_PATHLast As String = ""
        Public XmlCSV_READ_Last As String = "0"
        Public XmlCSV_WRITE_PATH As String = ""
        Public XmlCSV_WRITE_PATHLast As String = ""
        Public XmlCSV_WRITE_Last As String = "0"
        Public XmlEXCEL_PATH As String = ""
        Public XmlPDF_PATH As String = ""
        Public XmlLOG_PATH As String = ""
        Public XmlLOG As String = "0"
        Public Xml端末Level As String = "0"
        Public Xml担当Level As String = "0"
        Public XmlメンテMode As String = "0"
        Public Xml実行チェック As String = "False"
        Public XmlSuperPassWord As String = "0"
        Public XmlPrintNo As String = "0"
        Public Xml検索 As String = "0"
        Public Xml処理店舗 As String = "99999"
        Public Xmlプリンター As String = ""
        Public Xml週開始曜日 As String = "1"
        Public Xml下代表示 As String = "0"
        Public XmlTotalPage As String = "0"
    End Class

    Public Class mclsCommDB

        Public mstrPATH As String                               '起動フォルダ
        Public Xml初期設定 As New XmlSetup
        Public mcnnMate As New NpgsqlConnection

        Public mintSYSDATE As Integer                           'yyyymmdd
        Public mintSYSDATE_Time As Integer                      'hhmmss
        Public mstrMsg_1 As String = ""

        Public mstrCSV_Write_Title As String = ""
        Public mstrCSV_Write_Path As String = ""
        Public mstrCSV_Write_Name As String = ""
        Public mstrCSV_Write_Filter As String = ""
        Public mstrCSV_Write_Filter_Chk As String = ""
        Public mstrCSV_Write_File_Name As String = ""
        Public mintCSV_Write_Status As Integer                  '0:選択 2:キャンセル 9:エラー

        Private ReadOnly mShift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private ReadOnly mserializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlSetup))

        Private Function fnc初期設定_File() As String
            Return System.IO.Path.Combine(mstrPATH, "INI", "初期設定.xml")
        End Function

        ''' <summary>
        ''' 初期設定ファイルを読み込む。読めない時は False
        ''' </summary>
        Public Function pfc共通開始() As Boolean
            Try
                Using sr As New System.IO.StreamReader(fnc初期設定_File(), mShift_JIS)
                    Xml初期設定 = CType(mserializer.Deserialize(sr), XmlSetup)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 初期設定ファイルを書き戻す
        ''' </summary>
        Public Sub psb共通終了()
            Using sw As New System.IO.StreamWriter(fnc初期設定_File(), False, mShift_JIS)
                mserializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>
        ''' Xmlオラクルの接続文字列でデータベースに接続する
        ''' </summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' データベースの現在日付・時刻を取得する
        ''' </summary>
        Public Function pfcGetSysdate() As Boolean
            Try
                Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
                    Using rdr = cmd.ExecuteReader()
                        rdr.Read()
                        mintSYSDATE = CInt(rdr.GetString(0))
                        mintSYSDATE_Time = CInt(rdr.GetString(1))
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' メッセージマスターから intFrom～intTo のメッセージを取得し、最初の１件を mstrMsg_1 に設定する
        ''' </summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Try
                Using cmd As New NpgsqlCommand("SELECT msg FROM msg WHERE msgno BETWEEN @from AND @to ORDER BY msgno LIMIT 1", mcnnMate)
                    cmd.Parameters.AddWithValue("from", intFrom)
                    cmd.Parameters.AddWithValue("to", intTo)
                    Dim objMsg As Object = cmd.ExecuteScalar()
                    If objMsg Is Nothing Then
                        Return False
                    End If
                    mstrMsg_1 = CStr(objMsg)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 保存ダイアログで書出しファイルを選ぶ。選んだファイルは空にして始める
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            mstrCSV_Write_File_Name = ""
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    dlg.DefaultExt = mstrCSV_Write_Filter_Chk.TrimStart("."c)
                    dlg.AddExtension = True
                    dlg.OverwritePrompt = False
                    ' 書出しフォルダがなければ起動フォルダから(Mono は既定の Desktop がないと保存できない)
                    If mstrCSV_Write_Path <> "" AndAlso System.IO.Directory.Exists(mstrCSV_Write_Path) Then
                        dlg.InitialDirectory = mstrCSV_Write_Path
                    ElseIf System.IO.Directory.Exists(mstrPATH) Then
                        dlg.InitialDirectory = mstrPATH
                    End If
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 2
                        Exit Sub
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
                System.IO.File.WriteAllBytes(mstrCSV_Write_File_Name, New Byte() {})
                mintCSV_Write_Status = 0
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>
        ''' 選んだファイルに Shift_JIS で追記する。blnLine の時は改行を付ける
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnLine As Boolean, ByVal strData As String) As Boolean
            Try
                Using sw As New System.IO.StreamWriter(mstrCSV_Write_File_Name, True, mShift_JIS)
                    sw.Write(strData)
                    If blnLine Then
                        sw.Write(vbCrLf)
                    End If
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
