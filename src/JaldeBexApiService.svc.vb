''' <summary>
''' Serves trip schedules to API clients that pass a registered key, with a per-key request limit
''' applied first. JadwalPerjalanan checks the key through CheckAuthenticationPassed, then counts
''' the call against the key's most recent request row, using limits read by MaxRequestApi and
''' MinutesRequestApi. Only after both checks does it run one of three resource query templates and
''' map each returned row into a JadwalPerjalanan object. Rejection, rate limiting and any query or
''' mapping exception all yield Nothing.
''' </summary>
Public Class JaldeBexApiService
    Implements I_JaldeBexApiService
     
    Public Function JadwalPerjalanan(ApiKey As String, Optional StartDate As String = Nothing, Optional EndDate As String = Nothing) As System.Collections.Generic.List(Of JadwalPerjalanan) Implements I_JaldeBexApiService.JadwalPerjalanan
        'periksa api key yang dikirim
        If Not CheckAuthenticationPassed(ApiKey) Then
            Return Nothing
        Else
            'ApiKey sesaui, limited request
            Dim VarRequestSecurity As New Security_Api_Commercial_Request(Common.ConnectionString)

            Dim HasilCekSecurityReq As Boolean = False

            Dim tempRequestDateTime As DateTime = Date.Now
            Dim tempCounter As Integer = 0
            Dim tempId As Integer = 0

            ' Takes only the newest row for the key, so older windows never affect the count.
            ' Quotes are doubled before the key goes into the filter text.
            If VarRequestSecurity.GetDataFilterTopN(String.Format("ApiKey = '{0}' order by RequestDateTime desc", If(ApiKey, String.Empty).Replace("'", "''")), 1).IsHasResult Then
                HasilCekSecurityReq = True
                tempRequestDateTime = VarRequestSecurity.Row.RequestDateTime.Value
                tempCounter = VarRequestSecurity.Row.Counter
                tempId = VarRequestSecurity.Row.Id
            End If

            If HasilCekSecurityReq Then
                Dim distance As TimeSpan = Date.Now.Subtract(tempRequestDateTime)
                ' With the defaults of 3 requests per 60 minutes, if a row started at 10:00 holds
                ' 3 and a call comes at 10:30, the counter becomes 4 and the call is refused. A
                ' call at 11:01 is more than 60 minutes out, so it opens a new row at 1.
                If distance.TotalMinutes <= MinutesRequestApi() Then
                    tempCounter = tempCounter + 1
                    If tempCounter > MaxRequestApi() Then
                        ' The refused increment is never written, so the stored count stays at the
                        ' limit until the window runs out.
                        Return Nothing
                    Else
                        VarRequestSecurity.BeginUpdate(tempId)
                        VarRequestSecurity.UpdateRow.Counter = tempCounter
                        VarRequestSecurity.Update()
                    End If

                Else
                    ' The window has expired, so a fresh row starts a new window with this call as
                    ' its first.
                    VarRequestSecurity.Insert(ApiKey, Date.Now, 1)
                End If
            Else
                ' The key has no request history yet.
                VarRequestSecurity.Insert(ApiKey, Date.Now, 1)
            End If

            Try
                Dim results As System.Collections.Generic.List(Of JadwalPerjalanan) = New System.Collections.Generic.List(Of JadwalPerjalanan)()

                Dim RunnerQuery As New SqlRunnerEngine(Common.ConnectionString)
                Dim localStartDate As Boolean = False
                Dim localEndDate As Boolean = False
                ' Only values that IsDate accepts count. A value it rejects is treated the same as
                ' one that was never passed.
                If IsDate(StartDate) Then
                    localStartDate = True
                End If

                If IsDate(EndDate) Then
                    localEndDate = True
                End If

                ' If only EndDate is valid, it is ignored and the call falls through to the
                ' today-based third template.
                If (localStartDate = True) And (localEndDate = True) Then
                    ' Dates go into the templates as yyyyMMdd strings. The fixed "OPEN" always
                    ' fills placeholder {0}.
                    Dim StrStartDate As String = CType(StartDate, Date).ToString("yyyyMMdd")
                    Dim StrEndDate As String = CType(EndDate, Date).ToString("yyyyMMdd")
                    RunnerQuery.SelectScript(String.Format(My.Resources.QueryJadwalPerjalananApi_1, "OPEN", StrStartDate, StrEndDate))
                Else
                    If (localStartDate = True) Then
                        Dim StrStartDate As String = CType(StartDate, Date).ToString("yyyyMMdd")
                        RunnerQuery.SelectScript(String.Format(My.Resources.QueryJadwalPerjalananApi_2, "OPEN", StrStartDate))
                    Else
                        ' With no usable StartDate, today's date is the start.
                        Dim StrStartDate As String = Date.Now.ToString("yyyyMMdd")

                        RunnerQuery.SelectScript(String.Format(My.Resources.QueryJadwalPerjalananApi_3, "OPEN", StrStartDate))
                    End If
                End If

                ' An empty result gives an empty list, not Nothing.
                If RunnerQuery.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                    For i = 0 To RunnerQuery.RunnerDataSet.Tables(0).Rows.Count - 1
                        Dim objectData As New JadwalPerjalanan()
                        objectData.KodePerjalanan = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodePerjalanan")
                        objectData.KodeRute = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeRute")
                        objectData.KodeBus = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeBus")
                        Dim KodeDriver As String = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeDriver")
                        ' Joins the two driver codes as "first - second". For example, "D01" and
                        ' "D02" give "D01 - D02". If only the second is set, it is used alone.
                        ' Emptiness is tested against CommonCode._StringKosong.
                        If RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeDriver2") <> CommonCode._StringKosong Then
                            If KodeDriver <> CommonCode._StringKosong Then
                                KodeDriver = String.Format("{0} - {1}", KodeDriver, RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeDriver2"))
                            Else
                                KodeDriver = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeDriver2")
                            End If

                        End If
                        objectData.KodeDriver = KodeDriver
                        objectData.KodeKenek = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeKenek")
                        ' Both times are cast to Date and sent as text in "yyyy-MM-dd HH:mm" form.
                        objectData.WaktuKeberangkatan = CType(RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("WaktuKeberangkatan"), Date).ToString("yyyy-MM-dd HH:mm")
                        objectData.WaktuSampai = CType(RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("WaktuSampai"), Date).ToString("yyyy-MM-dd HH:mm")
                        objectData.Catatan = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("Catatan")
                        objectData.Origin = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("Origin")
                        objectData.Destination = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("Destination")
                        objectData.CatatanRute = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("CatatanRute")
                        objectData.CatatanRute2 = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("CatatanRute2")
                        objectData.KodeTipeBus = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("KodeTipeBus")
                        objectData.NamaTipeBus = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("NamaTipeBus")
                        objectData.NoPlatKendaraan = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("NoPlatKendaraan")
                        ' Driver names are joined the same way as the driver codes above.
                        Dim NamaSupir As String = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("NamaSupir")
                        If RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("NamaSupir2") <> CommonCode._StringKosong Then
                            If NamaSupir <> CommonCode._StringKosong Then
                                NamaSupir = String.Format("{0} - {1}", NamaSupir, RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("NamaSupir2"))
                            Else
                                NamaSupir = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("NamaSupir2")
                            End If
                        End If

                        objectData.NamaSupir = NamaSupir
                        objectData.NamaKenek = RunnerQuery.RunnerDataSet.Tables(0).Rows(i)("NamaKenek")
                        ' Seat availability is not computed here. Every item gets the fixed
                        ' CommonCode._Strip value.
                        objectData.AvailableSeat = CommonCode._Strip

                        results.Add(objectData)
                    Next
                End If
                Return results
            Catch ex As Exception
                ' Any exception in querying or mapping, such as a failed cast, ends the call with
                ' Nothing, the same result as an auth or rate-limit failure.
                Return Nothing
            End Try
        End If

    End Function

    ''' <summary>
    ''' A key passes if at least one row in the key table matches it exactly. A Nothing key is
    ''' searched as an empty string.
    ''' </summary>
    Private Function CheckAuthenticationPassed(ApiKey As String) As Boolean
        Dim VarSecutiryApiKey As New Security_ApiKey(Common.ConnectionString)

        If VarSecutiryApiKey.GetDataFilterTopN(String.Format("ApiKey = '{0}'", If(ApiKey, String.Empty).Replace("'", "''")), 1).IsHasResult Then
            Return True
        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' Returns the largest number of calls a key may make in one window. Falls back to 3 when there
    ''' is no "MaxRequestApi" config row. ConfigValue is converted to Integer on assignment.
    ''' </summary>
    Private Function MaxRequestApi() As Integer
        Dim results As Integer = 3

        Dim VarSecurityAppConfig As New Security_AppConfig(Common.ConnectionString)
        If VarSecurityAppConfig.GetDataByKey("MaxRequestApi").IsHasResult Then
            results = VarSecurityAppConfig.Row.ConfigValue
        End If

        Return results
    End Function

    ''' <summary>
    ''' Returns the window length in minutes, measured from the start of the newest request row.
    ''' Falls back to 60 when there is no "MinutesRequestApi" config row.
    ''' </summary>
    Private Function MinutesRequestApi() As Integer
        Dim results As Integer = 60

        Dim VarSecurityAppConfig As New Security_AppConfig(Common.ConnectionString)
        If VarSecurityAppConfig.GetDataByKey("MinutesRequestApi").IsHasResult Then
            results = VarSecurityAppConfig.Row.ConfigValue
        End If

        Return results
    End Function

End Class
