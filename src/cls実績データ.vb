Imports System.IO

Public Class cls実績データ

    Private mobjTbl As DataTable 　'XMLデータを受け入れるDataTable

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        Dim ds As DataSet = New DataSet

        'DataTableの作成
        mobjTbl = ds.Tables.Add("実績データ")
        ' All columns are String columns, so the 年月 comparisons below are text comparisons on the
        ' stored yyyy/MM form.
        mobjTbl.Columns.Add("年月")
        mobjTbl.Columns.Add("部門コード")
        mobjTbl.Columns.Add("科目コード")
        mobjTbl.Columns.Add("金額")

        'XMLから読込み
        Me.ReadXml()
    End Sub

    ''' <summary>
    ''' Works like the budget version: the distinct months with a nonzero amount, optionally limited
    ''' by department and account, in ascending order.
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
        ' Duplicates are dropped by comparing with the previous value, which relies on the 年月 sort
        ' placing equal months side by side.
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
    ''' Matches one month exactly: "2024" and "04" give '2024/04', so pstrMM must be written the way
    ''' the stored text is, and "4" would match nothing.
    ''' </summary>
    Public Function GetNengetsuView( _
        ByVal pstrYY As String, _
        ByVal pstrMM As String, _
        Optional ByVal pstrBumonCD As String = "" _
       ) As DataView
        Dim vw As DataView = New DataView(mobjTbl)
        Dim strYYMM As String = pstrYY & "/" & pstrMM
        Dim strFilter As String
        strFilter = "年月 = '" & strYYMM & "'"

        ' Only an empty code skips the department filter here; unlike the budget class, "999" is
        ' matched literally.
        If pstrBumonCD <> "" Then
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
        Dim vw As DataView = New DataView(mobjTbl)

        Dim strFromYYMM As String = Format(pdteFrom, "yyyy/MM")
        Dim strToYYMM As String = Format(pdteTo, "yyyy/MM")

        ' The department condition is always applied, so an empty pstrBumonCD matches only rows
        ' whose 部門コード is empty.
        vw.RowFilter = _
            "年月 >= '" & strFromYYMM & _
            "' And 年月 <= '" & strToYYMM & _
            "' And 部門コード = '" & pstrBumonCD & "'"

        ' Sorting by month first, then account, keeps each month's accounts together in time
        ' order.
        vw.Sort = "年月 ASC,科目コード ASC"

        Return vw
    End Function

    Public Function New実績データRow() As DataRow
        Return mobjTbl.Rows.Add()
    End Function

    ''' <summary>
    ''' Replaces the file content with the current table, so rows added with New実績データRow are kept
    ''' only after this call.
    ''' </summary>
    Public Sub WriteXml()
        mobjTbl.WriteXml(mfstrXMLPath())
    End Sub

    Public Function ReadXml() As DataTable
        Dim strXmlPath As String = mfstrXMLPath()
        ' Reloading clears the existing rows first; without a file, the table stays empty and
        ' later views return no rows.
        mobjTbl.Clear()

        If System.IO.File.Exists(strXmlPath) Then
            Try
                mobjTbl.ReadXml(strXmlPath)
            Catch ex As Exception
                Dim strMsg As String = ""
                strMsg &= "『実績データ』の読み込みに失敗しました。" & System.Environment.NewLine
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
        Return mobjTbl
    End Function

    ''' <summary>
    ''' 設定ファイルのパスを返します。
    ''' </summary>
    Private Function mfstrXMLPath() As String
        If Application.StartupPath.EndsWith("\") Then
            Return Application.StartupPath & "実績データ.xml"
        Else
            Return Application.StartupPath & "\実績データ.xml"
        End If
    End Function

    ''' <summary>
    ''' 存在する年のリストを返します。
    ''' </summary>
    Public ReadOnly Property NenList( _
        Optional ByVal pstrInitStr As String = Nothing) As ArrayList
        Get
            Dim aryNen As New ArrayList
            ' An initial entry, such as a blank choice for a list, always comes first, ahead of
            ' the years.
            If Not pstrInitStr Is Nothing Then
                aryNen.Add(pstrInitStr)
            End If

            Dim vw As New DataView(mobjTbl)
            vw.Sort = "年月"

            Dim strNen As String = ""
            Dim strTemp As String
            For ii As Integer = 0 To vw.Count - 1
                ' Each 年月 text is converted to a Date to take its year; the text sort keeps equal
                ' years adjacent, so 2023/11, 2023/12, 2024/01 yields 2023 and 2024.
                strTemp = CType(vw.Item(ii)("年月"), Date).Year.ToString
                If strTemp <> strNen Then
                    strNen = strTemp
                    aryNen.Add(strNen)
                End If
            Next
            Return aryNen
        End Get
    End Property

    ''' <summary>
    ''' 指定された年において存在する月のリストを返します。
    ''' </summary>
    ReadOnly Property TsukiList( _
        ByVal pstrYY As String, _
        Optional ByVal pstrInitStr As String = Nothing) As ArrayList
        Get
            Dim aryTsuki As New ArrayList
            If Not pstrInitStr Is Nothing Then
                aryTsuki.Add(pstrInitStr)
            End If

            Dim vw As New DataView(mobjTbl)

            vw.Sort = "年月"

            ' The year is bracketed by text bounds: "2024" gives '2024/01' to '2024/12', which
            ' covers every month of that year in the stored yyyy/MM form.
            Dim strYYMM1 As String = pstrYY & "/01"
            Dim strYYMM2 As String = pstrYY & "/12"
            vw.RowFilter = "年月 >='" & strYYMM1 & "' And 年月 <='" & strYYMM2 & "'"

            Dim strTsuki As String = ""
            Dim strTemp As String
            For ii As Integer = 0 To vw.Count - 1
                ' The month is padded to two digits, so 4 becomes "04" and the result matches the
                ' pstrMM form that GetNengetsuView expects.
                strTemp = CType(vw.Item(ii)("年月"), Date).Month.ToString
                If strTemp.Length = 1 Then
                    strTemp = "0" & strTemp
                End If
                If strTemp <> strTsuki Then
                    strTsuki = strTemp
                    aryTsuki.Add(strTsuki)
                End If
            Next
            Return aryTsuki
        End Get
    End Property
End Class
