Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' Keeps the subject master (code, name and display colour) in an XML file in the program folder.
''' ReadXml fills the table whose row order the report classes use as grid rows: the first row is
''' their base and the last row is left out of several sums. WriteXml saves the rows sorted by code,
''' so once saved, that order follows the codes.
''' </summary>
Public Class cls科目マスタ

    Private mobjTbl As DataTable

    Public Sub New()

        Dim objDS As New DataSet
        mobjTbl = objDS.Tables.Add("科目マスタ")
        mobjTbl.Columns.Add("コード")
        mobjTbl.Columns.Add("科目名称")
        mobjTbl.Columns.Add("表示色")

    End Sub

    Public ReadOnly Property Rows() As DataRowCollection
        Get
            Return mobjTbl.Rows
        End Get
    End Property

    Public Function New科目マスタRow() As DataRow

        ' Appends an empty row that is already in the table and returns it.
        Return mobjTbl.Rows.Add()

    End Function

    Public Sub WriteXml()

        Dim objDS As New DataSet
        Dim objTbl As DataTable = objDS.Tables.Add("科目マスタ")
        objTbl.Columns.Add("コード")
        objTbl.Columns.Add("科目名称")
        objTbl.Columns.Add("表示色")

        Dim objView As New DataView(mobjTbl)
        ' Codes are strings, so "10" sorts before "9" unless all codes have the same width.
        objView.Sort = "コード ASC"

        Dim objRow As DataRow
        ' Copies into a fresh table, so the file is in code order while the rows in memory keep
        ' their own order.
        For intI As Integer = 0 To objView.Count - 1
            objRow = objTbl.Rows.Add()
            objRow.Item("コード") = objView.Item(intI).Item("コード")
            objRow.Item("科目名称") = objView.Item(intI).Item("科目名称")
            objRow.Item("表示色") = objView.Item(intI).Item("表示色")
        Next

        objTbl.WriteXml(mfstrXMLPath())

    End Sub

    Public Function ReadXml() As DataTable

        Dim strXMLPath As String

        strXMLPath = mfstrXMLPath()

        ' Clearing first keeps a second read from duplicating rows.
        mobjTbl.Clear()
        If File.Exists(strXMLPath) = True Then
            Try
                mobjTbl.ReadXml(strXMLPath)
            Catch objEx As Exception
                Dim strErrMsg As String = ""
                strErrMsg = strErrMsg & "『科目マスタ』の読み込みに失敗しました。" & System.Environment.NewLine
                strErrMsg = strErrMsg & "処理を中断します。" & System.Environment.NewLine & System.Environment.NewLine
                strErrMsg = strErrMsg & objEx.Message
                MessageBox.Show(strErrMsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Application.Exit only asks the message loop to stop, so End stops the program here,
                ' before a caller goes on with an empty or partial table.
                Application.Exit()
                End
            End Try
        Else
            ' With no file, two rows are seeded, 00 first and 99 last, with no display colour;
            ' they stay in memory only until WriteXml saves them.
            Dim objRow As DataRow

            objRow = New科目マスタRow()
            objRow.Item("コード") = "00"
            objRow.Item("科目名称") = "売上高"

            objRow = New科目マスタRow()
            objRow.Item("コード") = "99"
            objRow.Item("科目名称") = "利益"
        End If

        ReadXml = mobjTbl

    End Function

    Private Function mfstrXMLPath() As String

        If Application.StartupPath.EndsWith("\") = True Then
            ' The two branches avoid a double backslash when StartupPath already ends with one.
            mfstrXMLPath = Application.StartupPath & "科目マスタ.xml"
        Else
            mfstrXMLPath = Application.StartupPath & "\科目マスタ.xml"
        End If

    End Function

End Class
