Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' Keeps the department master (code and name) in an XML file in the program folder; ReadXml loads
''' it, and WriteXml saves the rows in their current order without sorting.
''' </summary>
Public Class cls部門マスタ

	Private mobjTbl As DataTable

    Public Sub New()

		Dim objDS As New DataSet
		mobjTbl = objDS.Tables.Add("部門マスタ")
        mobjTbl.Columns.Add("コード")
        mobjTbl.Columns.Add("部門名称")

	End Sub

    Public ReadOnly Property Rows() As DataRowCollection
        Get
            Return mobjTbl.Rows
        End Get
    End Property

	Public Function New部門マスタRow() As DataRow

		' Appends an empty row that is already in the table and returns it.
		Return mobjTbl.Rows.Add()

	End Function

    Public Sub WriteXml()

		' Unlike the subject master, rows are written as they stand, so their order in the file is
		' their order in memory.
		mobjTbl.WriteXml(mfstrXMLPath())

	End Sub

    Public Function ReadXml() As DataTable

        Dim strXMLPath As String

        strXMLPath = mfstrXMLPath()

        ' Clearing first keeps a second read from duplicating rows; a missing file leaves the
        ' table empty, and cls月別実績 then has only its 999 column.
        mobjTbl.Clear()
        If File.Exists(strXMLPath) = True Then
            Try
                mobjTbl.ReadXml(strXMLPath)
            Catch objEx As Exception
                Dim strErrMsg As String = ""
                strErrMsg = strErrMsg & "『部門マスタ』の読み込みに失敗しました。" & System.Environment.NewLine
                strErrMsg = strErrMsg & "処理を中断します。" & System.Environment.NewLine & System.Environment.NewLine
                strErrMsg = strErrMsg & objEx.Message
                MessageBox.Show(strErrMsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Application.Exit only asks the message loop to stop, so End stops the program here,
                ' before a caller goes on with an empty or partial table.
                Application.Exit()
                End
            End Try
        End If

        ReadXml = mobjTbl

    End Function

	Private Function mfstrXMLPath() As String

        ' Avoids a double backslash when StartupPath already ends with one.
        If Application.StartupPath.EndsWith("\") = True Then
            mfstrXMLPath = Application.StartupPath & "部門マスタ.xml"
        Else
            mfstrXMLPath = Application.StartupPath & "\部門マスタ.xml"
        End If

    End Function

End Class
