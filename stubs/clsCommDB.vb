' Stand-in for the maker's clsCommDB library (common start and end, settings file, database, messages,
' file dialog and CSV writer), which is not to be had. Written from what the program calls.
Namespace clsCommDB

    Public Module ModCommDB
        Public Const INT_PARA_0 As Integer = 0
        Public Const INT_PARA_1 As Integer = 1
    End Module

    ''' <summary>The common settings file INI\初期設定.xml; every value is kept as text.</summary>
    Public Structure Xml初期設定Data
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
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public XmlTotalPage As String
    End Structure

    Public Class mclsCommDB
        Private Shared ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private ReadOnly serializer As New System.Xml.Serialization.XmlSerializer(GetType(Xml初期設定Data))

        Public mstrPATH As String = ""
        Public Xml初期設定 As Xml初期設定Data
        Public mcnnMate As New Oracle.DataAccess.Client.OracleConnection
        Public gintSYS_TYPE As Integer = 0
        Public mstrSYSTEM_DIR As String = ""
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

        Private ReadOnly Property 初期設定_File As String
            Get
                Return System.IO.Path.Combine(mstrPATH, "INI", "初期設定.xml")
            End Get
        End Property

        ''' <summary>Reads the common settings; False when the file is missing or unreadable.</summary>
        Public Function pfc共通開始(frm As Form) As Boolean
            Try
                Using rdr As New System.IO.StreamReader(初期設定_File, Shift_JIS)
                    Xml初期設定 = DirectCast(serializer.Deserialize(rdr), Xml初期設定Data)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes the common settings back.</summary>
        Public Sub psb共通終了()
            Using wtr As New System.IO.StreamWriter(初期設定_File, False, Shift_JIS)
                serializer.Serialize(wtr, Xml初期設定)
            End Using
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New Oracle.DataAccess.Client.OracleConnection
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub pfcGetSysdate()
            Dim dtb As DataTable = mcnnMate.Table("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')")
            mintSYSDATE = CInt(dtb.Rows(0)(0))
            mintSYSDATE_Time = CInt(dtb.Rows(0)(1))
        End Sub

        ''' <summary>SYSTM.MULTITAX of the settings' company; 0 when there is none.</summary>
        Public ReadOnly Property MultipleTax As Integer
            Get
                Dim dtb As DataTable = mcnnMate.Table("SELECT MULTITAX FROM SYSTM WHERE KAISYA = @p0", CInt(Val(Xml初期設定.Xml会社)))
                If dtb.Rows.Count = 0 Then Return 0
                Return CInt(dtb.Rows(0)(0))
            End Get
        End Property

        ''' <summary>The text of message intNo into mstrMsg_1; False when it is missing.</summary>
        Public Function FncGET_MSG(intNo As Integer, intNo2 As Integer) As Boolean
            Dim dtb As DataTable = mcnnMate.Table("SELECT MSG1 FROM MSG WHERE NO = @p0", intNo)
            If dtb.Rows.Count = 0 Then Return False
            mstrMsg_1 = dtb.Rows(0)(0).ToString
            Return True
        End Function

        ''' <summary>
        ''' Asks for the output file. Status 0: chosen, 1: cancelled, 2: the file can't be opened for
        ''' writing.
        ''' </summary>
        Public Function pfcCSV_Write_Main() As Boolean
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Return False
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            If Not mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk
            End If
            mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
            Try
                Using fs As New System.IO.FileStream(mstrCSV_Write_File_Name, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
                End Using
            Catch ex As Exception
                mintCSV_Write_Status = 2
                Return False
            End Try
            mintCSV_Write_Status = 0
            Return True
        End Function

        ''' <summary>Writes one line in Shift_JIS; a new file when blnAppend is False.</summary>
        Public Function pfcCSV_Write_Item(strPGMID As String, blnAppend As Boolean, strData As String) As Boolean
            Try
                Using wtr As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    wtr.WriteLine(strData)
                End Using
                Return True
            Catch ex As System.IO.IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
        End Function
    End Class

End Namespace
