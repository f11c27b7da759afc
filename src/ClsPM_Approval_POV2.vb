' Runs a create or an update stored procedure for each number in a list. fnPM_Approval_POV2 walks
' the list in order: numbers beginning with "17" always take the create procedure, and others are
' looked up with fdtCekNomorSPP, created when no SPP row matches and updated otherwise.
Imports RensaTix.ClsCore
Partial Public Class ClsPM_Approval_POV2

#Region "Constructor"
#End Region

#Region "Function"

    Public Function fnPM_Approval_POV2(ByVal pstrRequestUser As String, ByVal pblnApproval As Integer, ByVal pstrRequestType As String,
                                       Optional ByVal intID As Integer = Nothing,
                                       Optional ByVal pstrPrNumber As List(Of String) = Nothing) As RESULTTYPE
        Try

            ' If the list is Nothing, reading Count throws and the Catch returns FAILED; an empty
            ' list returns SUCCESS without running anything.
            For i As Integer = 0 To pstrPrNumber.Count - 1
                Dim FixPrNo As String = pstrPrNumber(i)

                ' Strings.Left returns the whole string when it is shorter than two characters, so
                ' "1" never matches "17".
                Dim pShortFix = Strings.Left(FixPrNo, 2)

                If pShortFix = "17" Then

                    Dim sSQL As String = ""

                    sSQL = ""
                    ' Doubling each apostrophe keeps the number inside one T-SQL string literal,
                    ' e.g. O'1 becomes 'O''1'.
                    sSQL = "Exec [RPT_SPPV2_Create_Main_v2]  '" & FixPrNo.Replace("'", "''") & "'"

                    mdlConnection.ExecQuery(sSQL)

                Else

                    Dim CekSPP As DataTable = fdtCekNomorSPP(FixPrNo)
                    If CekSPP.Rows.Count = 0 Then

                        Dim sSQL As String = ""

                        sSQL = ""
                        sSQL = "Exec [RPT_SPPV2_Create_Main_v2]  '" & FixPrNo.Replace("'", "''") & "'"

                        mdlConnection.ExecQuery(sSQL)

                    Else

                        Dim sSQL As String = ""

                        sSQL = ""
                        sSQL = "Exec [RPT_SPPV2_Update_Main_v2]  '" & FixPrNo.Replace("'", "''") & "'"

                        mdlConnection.ExecQuery(sSQL)

                    End If

                End If

            Next

            fnPM_Approval_POV2 = RESULTTYPE.SUCCESS

        Catch ex As Exception
            ' Numbers handled before the failing one stay processed.
            fnPM_Approval_POV2 = RESULTTYPE.FAILED
        End Try
    End Function

    ''' <summary>
    ''' Check whether the SPP number exists.
    ''' </summary>
    Public Function fdtCekNomorSPP(ByVal pstrPrNumber As String) As DataTable
        Dim sSQL As String = ""

        sSQL = ""
        sSQL = "SELECT * FROM SPP WHERE SPPNO = '" & pstrPrNumber.Replace("'", "''") & "'"

        fdtCekNomorSPP = mdlConnection.GetDataTable(sSQL)
    End Function

#End Region

End Class
