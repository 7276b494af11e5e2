Imports System.IO

Public Class cls予算データ

    Private mobjTbl As DataTable 　'XMLデータを受け入れるDataTable

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        Dim ds As DataSet = New DataSet

        'DataTableの作成
        mobjTbl = ds.Tables.Add("予算データ")
        ' Columns added with only a name are String columns, so every filter and sort on this
        ' table compares text, not numbers or dates.
        mobjTbl.Columns.Add("年度")
        mobjTbl.Columns.Add("年月")
        mobjTbl.Columns.Add("部門コード")
        mobjTbl.Columns.Add("科目コード")
        mobjTbl.Columns.Add("金額")

        'XMLから読込み
        Me.ReadXml()
    End Sub

    ''' <summary>
    ''' Returns the distinct 年月 values that have a nonzero amount, in ascending order; an empty
    ''' department or account code leaves that code unfiltered.
    ''' </summary>
    Public Function GetShiyouNengetsu(ByVal pstrBumonCd As String, ByVal pstrKamokuCd As String) As ArrayList
        '指定された部門科目で実績のある年月を返します。
        Dim vw As DataView = New DataView(mobjTbl)
        Dim strFilter As String = "金額 <> 0"
        If pstrBumonCd <> "" Then
            '部門が指定された
            strFilter = strFilter & "  And 部門コード = '" & pstrBumonCd & "'"
        End If
        If pstrKamokuCd <> "" Then
            '科目が指定された
            strFilter = strFilter & " And 科目コード = '" & pstrKamokuCd & "'"
        End If
        vw.RowFilter = strFilter
        vw.Sort = "年月 ASC"

        Dim aryNengetsu As ArrayList = New ArrayList

        Dim strNengetsu As String = ""
        Dim strBuf As String
        ' Sorting by 年月 puts equal months next to each other, so comparing each value with the
        ' previous one is enough to drop duplicates, e.g. 2024/04, 2024/04, 2024/05 gives 2024/04
        ' and 2024/05.
        For ii As Integer = 0 To vw.Count - 1
            strBuf = vw.Item(ii)("年月").ToString
            If strBuf <> strNengetsu Then
                strNengetsu = strBuf
                aryNengetsu.Add(strNengetsu)
            End If
        Next

        Return aryNengetsu
    End Function

    ''' <summary>
    ''' Returns the rows of one fiscal year, optionally narrowed to one department, sorted by
    ''' department and then account code.
    ''' </summary>
    Public Function GetNendoView( _
        ByVal pstrYY As String, _
        Optional ByVal pstrBumonCD As String = "" _
       ) As DataView
        Dim vw As DataView = New DataView(mobjTbl)
        Dim strFilter As String
        strFilter = "年度 = '" & pstrYY & "'"

        ' Both an empty code and "999" select every department; any other value is matched exactly
        ' against 部門コード.
        If pstrBumonCD <> "" And pstrBumonCD <> "999" Then
            strFilter = strFilter & " And 部門コード = '" & pstrBumonCD & "'"
        End If

        vw.RowFilter = strFilter
        vw.Sort = "部門コード ASC,科目コード ASC"
        Return vw
    End Function

  Public Function GetFromToView( _
      ByVal pdteFrom As Date, _
      ByVal pdteTo As Date, _
      ByVal pstrBumonCD As String _
     ) As DataView
'年月を指定してViewを返します。
    Dim vw As DataView = New DataView(mobjTbl)

    ' Formatting as yyyy/MM gives fixed-width text, so the text range check matches the date
    ' order: 2024-04-15 to 2025-03-01 becomes '2024/04' through '2025/03'.
    Dim strFromYYMM As String = Format(pdteFrom, "yyyy/MM")
    Dim strToYYMM As String = Format(pdteTo, "yyyy/MM")

    Dim strFilter As String = "年月 >= '" & strFromYYMM & "' And 年月 <= '" & strToYYMM & "'"
    ' As in GetNendoView, an empty code or "999" returns all departments.
    If pstrBumonCD <> "" And pstrBumonCD <> "999" Then
      strFilter = strFilter & " And 部門コード = '" & pstrBumonCD & "'"
    End If

    vw.RowFilter = strFilter
    vw.Sort = "部門コード ASC,科目コード ASC"
    Return vw
  End Function

    ''' <summary>
    ''' Adds an empty row to the shared table and returns it; the caller fills the columns, and
    ''' nothing reaches the file until WriteXml is called.
    ''' </summary>
    Public Function New予算データRow() As DataRow
        Return mobjTbl.Rows.Add()
    End Function

    ''' <summary>
    ''' Writes the whole table, including every change made through returned rows and views, to the
    ''' file next to the executable.
    ''' </summary>
    Public Sub WriteXml()
        mobjTbl.WriteXml(mfstrXMLPath())
    End Sub

    Public Function ReadXml() As DataTable
        Dim strXmlPath As String = mfstrXMLPath()
        ' Clearing first lets ReadXml be called again without doubling rows; when the file does
        ' not exist, the table is simply left empty.
        mobjTbl.Clear()

        If System.IO.File.Exists(strXmlPath) Then
            Try
                mobjTbl.ReadXml(strXmlPath)
            Catch ex As Exception
                Dim strMsg As String = ""
                strMsg &= "『予算データ』の読み込みに失敗しました。" & System.Environment.NewLine
                strMsg &= "処理を中断します。" & System.Environment.NewLine & System.Environment.NewLine
                strMsg &= ex.Message
                MessageBox.Show(strMsg, _
                                "エラー", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                ' Application.Exit only asks the message loop to stop, so End stops the program here,
                ' before a caller goes on with an empty or partial table.
                Application.Exit()
                End
            End Try
        End If
        ' The returned table is the same instance the views use, so edits made by the caller show
        ' up in this object.
        Return mobjTbl
    End Function

    ''' <summary>
    ''' 設定ファイルのパスを返します。
    ''' </summary>
    Private Function mfstrXMLPath() As String
        If Application.StartupPath.EndsWith("\") Then
            Return Application.StartupPath & "予算データ.xml"
        Else
            Return Application.StartupPath & "\予算データ.xml"
        End If
    End Function
End Class
