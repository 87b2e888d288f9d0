Imports System.Xml.Serialization
Imports Npgsql

''' <summary>
''' The settings file INI\初期設定.xml beside the program. Each field is one setting.
''' </summary>
Public Class clsXml初期設定
    Public Xml会社 As Integer
    Public Xml店舗 As Integer
    Public Xml名称 As String = ""
    Public Xml端末 As Integer
    Public Xml端末名称 As String = ""
    Public Xml担当者 As String = "00000"
    Public Xml複数起動 As Integer
    Public Xmlオラクル As String = ""
    Public XmlCSV_READ_PATH As String = ""
    Public XmlCSV_READ_PATHLast As String = ""
    Public XmlCSV_READ_Last As Integer
    Public XmlCSV_WRITE_PATH As String = ""
    Public XmlCSV_WRITE_PATHLast As String = ""
    Public XmlCSV_WRITE_Last As Integer
    Public XmlEXCEL_PATH As String = ""
    Public XmlPDF_PATH As String = ""
    Public XmlLOG_PATH As String = ""
    Public XmlLOG As String = ""
    Public Xml端末Level As Integer
    Public Xml担当Level As Integer
    Public XmlメンテMode As Integer
    Public Xml実行チェック As Boolean
    Public XmlSuperPassWord As Integer
    Public XmlPrintNo As Integer
    Public Xml検索 As Integer
    Public Xml処理店舗 As Integer
    Public Xmlプリンター As String = ""
    Public Xml週開始曜日 As Integer
    Public Xml下代表示 As Integer
    Public XmlTotalPage As Integer
End Class

''' <summary>
''' Common start and end, the database connection, the server date, messages, and the file dialog and
''' writer shared by CSV and PDF output.
''' </summary>
Public Class clsCommDB

    Public Const mstrINI_File As String = "\INI\初期設定.xml"

    Public mstrPATH As String = ""
    Public Xml初期設定 As New clsXml初期設定
    Public mcnnMate As NpgsqlConnection
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""
    ''' <summary>0: one user on this machine; otherwise each user's files go under LOCALUSER\user id.</summary>
    Public gintSYS_TYPE As Integer = 0
    Public gstrUSER_ID As String = Environment.UserName
    ''' <summary>Sequence number printed on each report.</summary>
    Public mintPrintSEQ_999 As Integer

    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    ''' <summary>0 chosen, 1 cancelled, 2 folder missing, 9 error.</summary>
    Public mintCSV_Write_Status As Integer

    Private ReadOnly mserializer As New XmlSerializer(GetType(clsXml初期設定))
    Private ReadOnly mShift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>Reads the settings file; False when it is missing or unreadable.</summary>
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        Try
            Using sr As New IO.StreamReader(mstrPATH & mstrINI_File, mShift_JIS)
                Xml初期設定 = CType(mserializer.Deserialize(sr), clsXml初期設定)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Writes the settings back.</summary>
    Public Sub psb共通終了()
        Using sw As New IO.StreamWriter(mstrPATH & mstrINI_File, False, mShift_JIS)
            mserializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    ''' <summary>Opens mcnnMate from the setting Xmlオラクル; False when the server can't be reached.</summary>
    Public Function pfcDBOpen() As Boolean
        Try
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The server's date and time as yyyymmdd and hhmmss.</summary>
    Public Sub pfcGetSysdate()
        Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
            Using dr = cmd.ExecuteReader()
                dr.Read()
                mintSYSDATE = CInt(dr.GetString(0))
                mintSYSDATE_Time = CInt(dr.GetString(1))
            End Using
        End Using
    End Sub

    ''' <summary>Reads the first message numbered intFrom..intTo into mstrMsg_1; False when there is none.</summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        mstrMsg_1 = ""
        Using cmd As New NpgsqlCommand("SELECT msg FROM msgmf WHERE msg_no BETWEEN @f AND @t ORDER BY msg_no LIMIT 1", mcnnMate)
            cmd.Parameters.AddWithValue("f", intFrom)
            cmd.Parameters.AddWithValue("t", intTo)
            Dim obj As Object = cmd.ExecuteScalar()
            If obj Is Nothing Then
                Return False
            End If
            mstrMsg_1 = CStr(obj)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Asks for the file to write, starting in mstrCSV_Write_Path with mstrCSV_Write_Name, and sets
    ''' mstrCSV_Write_File_Name, mstrCSV_Write_Path and mintCSV_Write_Status.
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                dlg.CheckPathExists = False
                dlg.OverwritePrompt = False
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Return
                End If
                Dim strFile As String = dlg.FileName
                If Not strFile.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                    strFile = strFile & mstrCSV_Write_Filter_Chk.ToLower
                End If
                If Not IO.Directory.Exists(IO.Path.GetDirectoryName(strFile)) Then
                    mintCSV_Write_Status = 2
                    Return
                End If
                mstrCSV_Write_File_Name = strFile
                mstrCSV_Write_Path = IO.Path.GetDirectoryName(strFile)
                mintCSV_Write_Status = 0
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    ''' <summary>
    ''' Writes to mstrCSV_Write_File_Name in Shift_JIS: blnAppend False starts a new file holding
    ''' strData as given, True appends strData as one line. False when the file can't be written.
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            Using sw As New IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, mShift_JIS)
                If blnAppend Then
                    sw.WriteLine(strData)
                Else
                    sw.Write(strData)
                End If
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
