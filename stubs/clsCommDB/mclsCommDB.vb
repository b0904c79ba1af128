' Stand-in for the suite's clsCommDB.dll (not available here): the settings file, the database
' connection, the system date, the message table, the CSV save dialog and writer, the log and the
' end-of-run save. Only the members that H2543LP calls.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>
    ''' The settings file INI\初期設定.xml beside the program, one String per value.
    ''' </summary>
    Public Class Xml初期設定Data
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xml週開始曜日 As String
        Public Xmlプリンター As String
        Public Xml合計検証 As String
        Public Xml複数実行 As String
        Public Xml履歴実行 As String
        Public XmlMATE As String
        Public Xml発仕分配 As String
        Public Xml伝票変更Pass As String
        Public Xml伝票削除Pass As String
        Public Xml下代表示 As String
    End Class

    Public Class mclsCommDB

        Public Xml初期設定 As New Xml初期設定Data
        Public mstrPATH As String = ""
        Public gintSYS_TYPE As Integer = 0
        Public mstrSYSTEM_DIR As String = ""
        Public mbln起動終了No_Log As Boolean

        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String = ""

        Public mstrCSV_Write_Title As String = ""
        Public mstrCSV_Write_Path As String = ""
        Public mstrCSV_Write_Name As String = ""
        Public mstrCSV_Write_Filter As String = ""
        Public mstrCSV_Write_Filter_Chk As String = ""
        Public mstrCSV_Write_File_Name As String = ""
        Public mintCSV_Write_Status As Integer

        ''' <summary>
        ''' Shows the save dialog modally. A test may hand in its own answer in place of a user.
        ''' </summary>
        Public Shared CSV_Write_Dialog As Func(Of SaveFileDialog, DialogResult) = Function(dlg) dlg.ShowDialog()

        Private ReadOnly mSerializer As New XmlSerializer(GetType(Xml初期設定Data))

        Private Function fnc設定File() As String
            Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
        End Function

        ''' <summary>
        ''' Reads the settings file. False when it is missing or unreadable.
        ''' </summary>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                Using sr As New StreamReader(fnc設定File(), Encoding.UTF8)
                    Xml初期設定 = CType(mSerializer.Deserialize(sr), Xml初期設定Data)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the settings back to the settings file.
        ''' </summary>
        Public Sub psb共通終了()
            Using sw As New StreamWriter(fnc設定File(), False, Encoding.UTF8)
                mSerializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力ERR("clsCommDB", "DB接続", ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The database's clock as yyyymmdd and hhmmss.
        ''' </summary>
        Public Sub pfcGetSysdate()
            Dim cmd As New OracleCommand("SELECT TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDD') AS D, TO_CHAR(LOCALTIMESTAMP, 'HH24MISS') AS T", mcnnMate)
            Dim rd As OracleDataReader = cmd.ExecuteReader()
            If rd.Read() Then
                mintSYSDATE = CInt(rd("D"))
                mintSYSDATE_Time = CInt(rd("T"))
            End If
            rd.Close()
        End Sub

        ''' <summary>
        ''' True with the text of message intNo1 in mstrMsg_1; False when there is none.
        ''' </summary>
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
            Dim cmd As New OracleCommand("SELECT MSG1 FROM MSGMF WHERE CD = :CD", mcnnMate)
            cmd.Parameters.Add("CD", intNo1)
            Dim rd As OracleDataReader = cmd.ExecuteReader()
            FncGET_MSG = rd.Read()
            If FncGET_MSG Then mstrMsg_1 = CStr(rd("MSG1"))
            rd.Close()
        End Function

        ''' <summary>
        ''' Asks for the CSV file. Status 0 chosen, 1 a wrong file type or a file that cannot be
        ''' written, 2 cancelled.
        ''' </summary>
        Public Function pfcCSV_Write_Main() As Boolean
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                dlg.OverwritePrompt = False
                If CSV_Write_Dialog(dlg) <> DialogResult.OK Then
                    mintCSV_Write_Status = 2
                    Return False
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using

            mintCSV_Write_Status = 1
            If Not mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then Return False
            Try
                Using fs As New FileStream(mstrCSV_Write_File_Name, FileMode.Append, FileAccess.Write)
                End Using
            Catch ex As Exception
                psbログ出力ERR("clsCommDB", "CSV書出", ex)
                Return False
            End Try
            mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
            mintCSV_Write_Status = 0
            Return True
        End Function

        ''' <summary>
        ''' Writes strData and a line end to the chosen CSV file in Shift_JIS, appending or starting
        ''' the file anew. False on an I/O error.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Encoding.GetEncoding("Shift_JIS"))
                    sw.Write(strData & vbCrLf)
                End Using
                Return True
            Catch ex As IOException
                psbログ出力ERR(strPGMID, "CSV書出", ex)
                Return False
            End Try
        End Function

        Public Sub psbログ出力(ByVal strText As String)
            If Xml初期設定.XmlLOG <> "1" Then Exit Sub
            Try
                File.AppendAllText(Path.Combine(Xml初期設定.XmlLOG_PATH, "LOG_" & Format(Now, "yyyyMMdd") & ".log"),
                                   Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strText & vbCrLf, Encoding.UTF8)
            Catch ex As IOException
            End Try
        End Sub

        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String, ByVal ex As Exception)
            psbログ出力(strPGMID & " " & strText & If(ex Is Nothing, "", " " & ex.Message))
        End Sub

    End Class

End Namespace
