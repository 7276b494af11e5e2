Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' Keeps the fiscal closing month and the year-naming pattern in an XML file in the program folder,
''' and turns a date into the name of its fiscal year. GetNendo loads the file on first use and
''' reads only the first row.
''' </summary>
Public Class cls決算月データ

    Private mobjTbl As DataTable

    ''' <returns>決算年度を戻す。</returns>

    Public Function GetNendo(ByVal pdteYYMMDD As Date) As String
        ' If the file is missing, the table stays empty after loading and Rows(0) below throws.
        If mobjTbl.Rows.Count = 0 Then
            Call ReadXml()
        End If
        Dim intY As Integer = pdteYYMMDD.Year
        Dim intMonth As Integer = pdteYYMMDD.Month
        ' Months after the closing month belong to the year ending in the next calendar year: with
        ' closing month 3, May 2014 gives 2015 and February 2014 gives 2014.
        If intMonth > CInt(mobjTbl.Rows(0).Item("決算月").ToString) Then
            intY = intY + 1
        End If
        ' With 期首 the year is named by its start, so those examples become 2014 and 2013; with
        ' closing month 12 the year never crosses a calendar year, so nothing changes.
        If mobjTbl.Rows(0).Item("年度パターン").ToString = "期首" And _
            CInt(mobjTbl.Rows(0).Item("決算月").ToString) <> 12 Then
            intY = intY - 1
        End If
        GetNendo = intY.ToString
    End Function

    Public Sub New()

        Dim objDS As New DataSet
        mobjTbl = objDS.Tables.Add("決算月データ")
        mobjTbl.Columns.Add("決算月")
        mobjTbl.Columns.Add("年度パターン")

    End Sub

    Public ReadOnly Property Rows() As DataRowCollection
        Get
            Return mobjTbl.Rows
        End Get
    End Property

    Public Function New決算月データRow() As DataRow

        ' Rows.Add with no values appends an empty row that is already in the table and returns
        ' it.
        Return mobjTbl.Rows.Add()

    End Function

    Public Sub WriteXml()

        mobjTbl.WriteXml(mfstrXMLPath())

    End Sub

    Public Function ReadXml() As DataTable

        Dim strXMLPath As String

        strXMLPath = mfstrXMLPath()

        ' Clearing first keeps a second read from duplicating rows; a missing file leaves the
        ' table empty.
        mobjTbl.Clear()
        If File.Exists(strXMLPath) = True Then
            Try
                mobjTbl.ReadXml(strXMLPath)
            Catch objEx As Exception
                Dim strErrMsg As String = ""
                strErrMsg = strErrMsg & "『決算月データ』の読み込みに失敗しました。" & System.Environment.NewLine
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
            mfstrXMLPath = Application.StartupPath & "決算月データ.xml"
        Else
            mfstrXMLPath = Application.StartupPath & "\決算月データ.xml"
        End If

    End Function

End Class
