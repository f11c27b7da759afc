' Builds or refreshes the SPJ record for one trip, and lists an agent's ticket sales over a date
' range. Both are behind the same API key and user password check. CreateSPJ reads the trip header
' and may insert baggage tickets first. It then calls GetNetIncome, which walks each agent with
' tickets on the trip and totals ticket revenue less that agent's commission and fees, handing
' back the passenger count through a ByRef argument. The totals and a generated note of agents and
' pickup points go to the trip's existing Helper_SPJ row, or to a new row with a monthly
' sequential code. KomisiAgen runs a stored query for the calling user's employee code and maps
' each row to a KomisiAgen item.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Web.Script.Serialization

Partial Public Class Service1
    Implements I_BRIVETROService

  ''' <summary>
  ''' Returns an empty CreateSPJ when the credentials fail or the trip has no header row; otherwise
  ''' it writes the SPJ and fills every result field. Bagasi is either empty or "count-price"; a
  ''' non-empty value without a dash makes the index 1 access throw.
  ''' </summary>
  Public Function CreateSPJ(KodePerjalanan As String, UserId As String, Authentication As String, Code As String, Bagasi As String) As CreateSPJ
    Dim res As New CreateSPJ
    Dim l_security As New Security_WebUser(Common.ConnectionString)
    Dim fromSpj As New SqlRunnerEngine(Common.ConnectionString) 'header spj
    Dim fromAgen As New SqlRunnerEngine(Common.ConnectionString) 'daftar agen
    Dim fromTiket As New SqlRunnerEngine(Common.ConnectionString) 'daftar tiket

    Dim agenFinder As New Process_Tiket(Common.ConnectionString)
    Dim jadwalFinder As New View_Jadwal(Common.ConnectionString)
    Dim RuteLayananFinder As New Administration_RuteLayanan(Common.ConnectionString)

    ' Access requires all of these: Code equals the API key, the user exists, both passwords match
    ' once CommonCode._Tambah and CommonCode._Spasi are stripped from each, and the account is not
    ' suspended and is active. AndAlso short-circuits, so l_security.Row is read only after
    ' GetDataByKey found the user.
    If Code = CommonCode._ApiKey AndAlso l_security.GetDataByKey(UserId).IsHasResult AndAlso
      Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = l_security.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) _
     AndAlso l_security.Row.Suspended = CommonCode._No AndAlso l_security.Row.Active = CommonCode._Yes Then
      '********************************************
      'Get data SPJ
      fromSpj.SelectScript(String.Format(My.Resources.Resources.QuerySPJ_1, Replace(KodePerjalanan, "'", "''")))
      ' Only the first header row is used, and the CType casts to String, DateTime and Double
      ' throw if any of these columns holds DBNull.
      If fromSpj.RunnerDataSet.Tables(0).Rows.Count > 0 Then
        Dim KodeRute As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("KodeRute"), String)
        Dim NoPlatKendaraan As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("NoPlatKendaraan"), String)
        Dim KodeDriver1 As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("KodeDriver1"), String)
        Dim NamaDriver1 As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("NamaDriver1"), String)
        Dim KodeDriver2 As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("KodeDriver2"), String)
        Dim NamaDriver2 As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("NamaDriver2"), String)
        Dim Driver As String = String.Empty
        ' Each driver becomes "Name-Code", and a second driver is appended after a space, e.g.
        ' "NAME1-D01 NAME2-D02"; with only the second driver present the string starts with a
        ' space.
        If Not KodeDriver1 = String.Empty Then
          Driver = String.Format("{0}-{1}", NamaDriver1, KodeDriver1)
        End If
        If Not KodeDriver2 = String.Empty Then
          Driver = Driver & " " & String.Format("{0}-{1}", NamaDriver2, KodeDriver2)
        End If
        'juga helper
        Dim KodeKenek As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("KodeKenek"), String)
        Dim NamaKenek As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("NamaKenek"), String)
        Dim Kenek As String = String.Empty
        ' Kenek follows the same "Name-Code" form and stays empty when KodeKenek is empty.
        If Not KodeKenek = String.Empty Then
          Kenek = String.Format("{0}-{1}", NamaKenek, KodeKenek)
        End If
        Dim Asal As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("Origin"), String)
        Dim Tujuan As String = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("Destination"), String)
        Dim NamaRute As String = String.Format("{0} - {1}", Asal, Tujuan)
        Dim TanggalKeberangkatan As DateTime = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("WaktuKeberangkatan"), DateTime)
        Dim UangBekal As Double = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("UangBekal"), Double)
        Dim NominalTitip As Double = CType(fromSpj.RunnerDataSet.Tables(0).Rows(0)("NominalTitip"), Double)

        'tambahkan tiket bagasi kalau ada input
        Dim NomorBangku As String = ""
        ' The baggage seat prefix is the route's bus-type seat code plus "B"; if the schedule or
        ' route lookup fails the prefix stays empty and baggage seats become just "1", "2" and so
        ' on.
        If jadwalFinder.GetDataFilter(String.Format("KodePerjalanan='{0}'", Replace(KodePerjalanan, "'", "''"))).IsHasResult AndAlso RuteLayananFinder.GetDataByKey(jadwalFinder.Row.KodeRute).IsHasResult Then
          NomorBangku = GetKodeBangkuBus(RuteLayananFinder.Row.KodeTipeBus) & "B"
        End If

        Dim JumlahBagasi As Integer = 0
        Dim HargaBagasi As Double = 0
        If Not Bagasi = "" Then
          JumlahBagasi = Convert.ToDouble(Bagasi.Split("-")(0))
          HargaBagasi = Convert.ToDouble(Bagasi.Split("-")(1))
        End If

        ' Baggage tickets are inserted before GetNetIncome runs, so its baggage queries already
        ' include them in the net total.
        If JumlahBagasi > 0 Then
          For i As Integer = 0 To JumlahBagasi - 1
            ' The code is "KT", the current time to the second plus one second a ticket, and the
            ' trip code with "BS" removed.
            Dim KodeTiket As String = String.Format("{0}{1}", "KT", DateTime.Now.AddSeconds(i).ToString("yyMMddHHmmss")) & KodePerjalanan.Replace("BS", "")
            ' NomorBangku & i + 1 groups as NomorBangku & (i + 1) because + binds tighter than &,
            ' so seats run from 1 to JumlahBagasi. The passenger name "BAGASI" is what
            ' GetNetIncome filters on to tell baggage from passengers.
            agenFinder.Insert(KodeTiket, KodePerjalanan, NomorBangku & i + 1, "BAGASI", "", HargaBagasi, CommonCode._No, Nothing, Nothing, "p_.KodePickup", "p_.KodeDestinasi", "KodeAgen", CommonCode._No, Nothing, _
                                Nothing, CommonCode._No, Nothing, Nothing, CommonCode._No, UserId, Common.GetDateNow, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
          Next
        End If

        ' ambil data tiket terjual dan beri penjelasan ada berapa agen
        ' tampung semua ke string Agen. bila agen bagasi, masukkan sebagai bagas. ketika ada pickup point
        Dim TotalTicketSold As Integer = 0
        Dim TotalSetorNetto As Double = 0
        ' GetNetIncome returns the net amount and fills TotalTicketSold by reference with the
        ' passenger tickets it counted.
        TotalSetorNetto = GetNetIncome(KodePerjalanan, TotalTicketSold)
        Dim sDaftarAgen As String = String.Empty
        'now get header
        fromAgen.SelectScript(String.Format(My.Resources.Resources.QuerySPJ_2, Replace(KodePerjalanan, "'", "''")))
        If fromAgen.RunnerDataSet.Tables(0).Rows.Count > 0 Then
          For i = 0 To fromAgen.RunnerDataSet.Tables(0).Rows.Count - 1
            ' Each agent line reads "<TotalTiket>  <NamaAgen>" with two spaces, one line per row
            ' of QuerySPJ_2.
            sDaftarAgen += String.Format("{0}  {1}", fromAgen.RunnerDataSet.Tables(0).Rows(i)("TotalTiket"), fromAgen.RunnerDataSet.Tables(0).Rows(i)("NamaAgen")) & vbNewLine
          Next
        End If

        'beri spasi
        If Not sDaftarAgen = String.Empty Then
          sDaftarAgen += vbNewLine
        End If

        'masuk bagasi jika ada
        If JumlahBagasi > 0 Then
          ' The baggage line "BAGASI  n" is added only when at least one agent line exists; with
          ' no agents the baggage goes unmentioned in the note.
          If Not sDaftarAgen = String.Empty Then
            sDaftarAgen += String.Format("{0}  {1}", "BAGASI", JumlahBagasi) & vbNewLine
          End If
        End If

        'catatan diperumit
        'SC - AG0001 penumpang elf naik dari plaju 3
        'SC - AG0001 penumpang elf di pasar kliring 1
        'SC - AG0186 2 penumpang naik dari simpang ogan
        fromTiket.SelectScript(String.Format(My.Resources.Resources.QuerySPJ_3, Replace(KodePerjalanan, "'", "''")))
        If fromTiket.RunnerDataSet.Tables(0).Rows.Count > 0 Then
          For i = 0 To fromTiket.RunnerDataSet.Tables(0).Rows.Count - 1
            ' Pickup lines read "<TotalTiket> ORG NAIK DARI <PickupPoint>", one per row of
            ' QuerySPJ_3.
            sDaftarAgen += String.Format("{0} ORG NAIK DARI {1}", fromTiket.RunnerDataSet.Tables(0).Rows(i)("TotalTiket"), fromTiket.RunnerDataSet.Tables(0).Rows(i)("PickupPoint")) & vbNewLine
          Next
        End If

        ' Trim drops the trailing newline left by the last line, and the whole note is stored
        ' uppercase.
        sDaftarAgen = sDaftarAgen.Trim
        sDaftarAgen = sDaftarAgen.ToUpper()

        ' insert spj 
        'cek spj baru ada atau engga
        Dim helperSpj As New Helper_SPJ(Common.ConnectionString)
        Dim KodeJalan As String = String.Empty
        ' The update is keyed by KodePerjalanan: an existing SPJ keeps its KodeJalan and has every
        ' listed field overwritten, with MB and MO recording the user and time of the change.
        If helperSpj.GetDataFilterTopN(String.Format("KodePerjalanan = '{0}'", Replace(KodePerjalanan, "'", "''")), 1).IsHasResult Then
          'spj sudah ada, update saja
          Dim KodeSpj As String = helperSpj.Row.KodeJalan

          helperSpj = New Helper_SPJ(Common.ConnectionString)
          helperSpj.BeginUpdate(KodeSpj)
          helperSpj.UpdateRow.JumlahPenumpang = TotalTicketSold
          helperSpj.UpdateRow.TotalPenjualan = TotalSetorNetto
          helperSpj.UpdateRow.TitipanUangJKT = NominalTitip
          helperSpj.UpdateRow.Catatan = sDaftarAgen
          helperSpj.UpdateRow.UangBekal = UangBekal
          helperSpj.UpdateRow.NoPlatKendaraan = NoPlatKendaraan
          helperSpj.UpdateRow.Asal = Asal
          helperSpj.UpdateRow.Tujuan = Tujuan
          helperSpj.UpdateRow.Rute = NamaRute
          helperSpj.UpdateRow.TanggalJalan = TanggalKeberangkatan
          helperSpj.UpdateRow.Supir = Driver
          helperSpj.UpdateRow.Kenek = Kenek
          helperSpj.UpdateRow.MB = UserId
          helperSpj.UpdateRow.MO = Common.GetDateNow
          helperSpj.Update()

          KodeJalan = KodeSpj
        Else
          'spj tidak ada, baru insert
          helperSpj = New Helper_SPJ(Common.ConnectionString)


          Dim NewId As String = CommonCode._StringKosong
          ' A new code is "SPJ", the two-digit year and month, then a four-digit sequence. The
          ' highest code with that prefix is found by descending order, and its last four digits
          ' are incremented and zero-padded: a last sequence 0012 gives 0013, and a month with no
          ' code yet starts at 0001.
          Dim tempId As String = String.Format("{0}{1}", "SPJ", Date.Now().ToString("yyMM"))
          If helperSpj.GetDataFilterTopN(String.Format("KodeJalan like '{0}%' order by KodeJalan desc", tempId), 1).IsHasResult Then
            NewId = tempId & (CType(Microsoft.VisualBasic.Right(helperSpj.Row.KodeJalan, 4), Integer) + 1).ToString.PadLeft(4, "0")
          Else
            NewId = tempId & "0001"
          End If
          ' The insert passes the same values the update branch writes, so both branches leave an
          ' equivalent row apart from the creation fields.
          helperSpj.Insert(NewId, KodePerjalanan, TotalTicketSold, TotalSetorNetto, NominalTitip, sDaftarAgen, UangBekal, NoPlatKendaraan, Asal, Tujuan, _
                           NamaRute, TanggalKeberangkatan, Driver, Kenek, UserId, Common.GetDateNow, Nothing, Nothing)

          KodeJalan = NewId
        End If

        ' The result fields are filled only on this path; amounts are Double.ToString, formatted
        ' in the current culture.
        res.KodeJalan = KodeJalan
        res.NoPlatKendaraan = NoPlatKendaraan
        res.Driver = Driver
        res.Kenek = Kenek
        res.Rute = NamaRute
        ' The "MMM" month abbreviation also follows the current culture.
        res.Tanggal = TanggalKeberangkatan.ToString("dd-MMM-yyyy")
        res.Jam = TanggalKeberangkatan.ToString("HH:mm")
        res.Asal = Asal
        res.Tujuan = Tujuan
        res.TotalPenumpang = TotalTicketSold.ToString
        res.TotalSetorNetto = TotalSetorNetto.ToString
        res.TitipUang = NominalTitip.ToString
        res.UangBekal = UangBekal.ToString
        res.Catatan = sDaftarAgen
      End If

    End If

    Return res
  End Function

  ''' <summary>
  ''' TanggalAkhir comes first in the signature, but the query receives the agent code, TanggalAwal
  ''' and TanggalAkhir as placeholders {0}, {1} and {2}. The result is an empty list when
  ''' authentication fails or no rows match.
  ''' </summary>
  Public Function KomisiAgen(TanggalAkhir As String, TanggalAwal As String, UserId As String, Authentication As String, Code As String) As List(Of KomisiAgen) Implements I_BRIVETROService.KomisiAgen
    Dim res As New List(Of KomisiAgen)
    Dim l_security As New Security_WebUser(Common.ConnectionString)
    Dim fromSpj As New SqlRunnerEngine(Common.ConnectionString)

    If Code = CommonCode._ApiKey AndAlso l_security.GetDataByKey(UserId).IsHasResult AndAlso
      Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = l_security.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) _
     AndAlso l_security.Row.Suspended = CommonCode._No AndAlso l_security.Row.Active = CommonCode._Yes Then

      ' The agent code is the authenticated user's EmployeeCode, so callers cannot ask for another
      ' agent's rows through this method.
      Dim KodeAgen As String = l_security.Row.EmployeeCode
      Dim sql As String = String.Format(My.Resources.Resources.QueryKomisiAgen2, KodeAgen, Replace(TanggalAwal, "'", "''"), Replace(TanggalAkhir, "'", "''"))
      fromSpj.SelectScript(sql)
      If fromSpj.RunnerDataSet.Tables(0).Rows.Count > 0 Then
        For i As Integer = 0 To fromSpj.RunnerDataSet.Tables(0).Rows.Count - 1
          Dim d As New KomisiAgen
          d.KodeAgen = CType(fromSpj.RunnerDataSet.Tables(0).Rows(i)("KodeAgen"), String)
          d.NamaAgen = CType(fromSpj.RunnerDataSet.Tables(0).Rows(i)("NamaAgen"), String)
          d.KodePerjalanan = CType(fromSpj.RunnerDataSet.Tables(0).Rows(i)("KodePerjalanan"), String)
          ' The departure time is returned as text in "yyyy-MM-dd HH:mm" form, and TotalTiket as
          ' the integer count converted to text.
          d.WaktuKeberangkatan = CType(fromSpj.RunnerDataSet.Tables(0).Rows(i)("WaktuKeberangkatan"), DateTime).ToString("yyyy-MM-dd HH:mm")
          d.AsalTujuan = String.Format("{0} - {1}", fromSpj.RunnerDataSet.Tables(0).Rows(i)("Origin"), fromSpj.RunnerDataSet.Tables(0).Rows(i)("Destination"))
          d.NamaTipeBus = CType(fromSpj.RunnerDataSet.Tables(0).Rows(i)("NamaTipeBus"), String)
          d.KodeBus = CType(fromSpj.RunnerDataSet.Tables(0).Rows(i)("KodeBus"), String)
          d.TotalTiket = CType(fromSpj.RunnerDataSet.Tables(0).Rows(i)("TotalTiketTerjual"), Integer).ToString
          res.Add(d)
        Next
      End If
    End If

    Return res
  End Function

  ''' <summary>
  ''' Computes the trip revenue kept after agent commissions: for each agent with tickets on the
  ''' trip, the sum of passenger prices minus that agent's fee, plus baggage prices in full. An
  ''' unknown trip or a trip with no agents returns 0 and sets TicketSold to 0.
  ''' </summary>
  Public Function GetNetIncome(KodePerjalanan As String, ByRef TicketSold As Integer) As Double
    Dim agen As New Administration_Agent(Common.ConnectionString)
    Dim agenFinder As New Administration_Agent(Common.ConnectionString)
    Dim agenFeeFinder As New Administration_AgentFee(Common.ConnectionString)
    Dim RuteLayananFinder As New Administration_RuteLayanan(Common.ConnectionString)
    Dim busFinder As New Administration_BusType(Common.ConnectionString)
    Dim pointFinder As New Administration_PickupPoint(Common.ConnectionString)
    Dim jadwalFinder As New Process_Jadwal(Common.ConnectionString)
    Dim tiketFinder As New Process_Tiket(Common.ConnectionString)
    Dim sqlRunner As New SqlRunnerEngine(Common.ConnectionString)

    Dim TipeBus As String = ""
    Dim TipeBusHelper As String = ""
    Dim UangMakan As Double = 0
    Dim UangBekal As Double = 0

    ' The bus class is checked in the order BAC, EXE, VIP, so a type containing both BAC and VIP
    ' maps to BAC; a type containing none leaves TipeBusHelper empty, and the fee lookups then
    ' match TipeBusHelper = ''.
    If jadwalFinder.GetDataFilter(String.Format("KodePerjalanan='{0}'", Replace(KodePerjalanan, "'", "''"))).IsHasResult Then
      'lookup harga berdasarkan tipe bus, uang makan dan uang bekal
      If RuteLayananFinder.GetDataByKey(jadwalFinder.Rows(0).KodeRute).IsHasResult Then
        TipeBus = RuteLayananFinder.Row.KodeTipeBus 'SC-VIP-22
        UangMakan = RuteLayananFinder.Row.UangMakan
        UangBekal = RuteLayananFinder.Row.UangBekal
        If TipeBus Like "*BAC*" Then
          TipeBusHelper = "BAC"
        ElseIf TipeBus Like "*EXE*" Then
          TipeBusHelper = "EXE"
        ElseIf TipeBus Like "*VIP*" Then
          TipeBusHelper = "VIP"
        End If
      End If
    End If

    Dim penumpang As Integer = 0
    Dim UangMakanDiPBK As String = "Yes"
    ' PendapatanBrutoFee is shared across agents but reassigned before each use, so no value
    ' carries over between agents.
    Dim PendapatanBrutoFee As Double = 0 'pendapatan kotor sebelum potongan uang makan dan ibu
    Dim PendapatanMakan As Double = 0 'pendapatan dikurangi makan
    Dim PendapatanBekal As Double = 0 'pendapatan untuk agen telah memotong cash ibu
    Dim PendapatanNetto As Double = 0

    ' These are the agents that hold at least one ticket on the trip, each taken once.
    agenFinder.GetDataFilter(String.Format("KodeAgen in (select distinct KodeAgen from Process_Tiket where KodePerjalanan = '{0}')", Replace(KodePerjalanan, "'", "''")))
    For Each currAgen In agenFinder.Rows
      ' Two fixed agent codes take the pickup-point branch below; every other agent is charged at
      ' its own rates.
      If Not currAgen.KodeAgen = "AG0166" AndAlso Not currAgen.KodeAgen = "AG0040" Then
        Dim PendapatanBrutoAgen As Double = 0 'pendapatan kotor sebelum potongan uang makan dan ibu
        Dim PendapatanBrutoAgen1 As Double = 0 'pendapatan dikurangi makan
        Dim JmlTicketTerjual As Integer = 0
        ' The agent row's rates are defaults; a matching agent-fee row for this bus class replaces
        ' the commission and the food flag, and replaces the fee only when Sales is non-null and
        ' positive.
        Dim PersenAgent As Double = currAgen.Komisi / 100
        Dim FeePassenger As Double = currAgen.HandlingPassenger
        Dim Wilayah As String = currAgen.Wilayah
        UangMakanDiPBK = currAgen.FoodFee
        Dim FeeAgen As Double = currAgen.AgentFee

        If agenFeeFinder.GetDataFilter(String.Format("KodeAgen = '{0}' And TipeBusHelper = '{1}'", currAgen.KodeAgen, TipeBusHelper)).IsHasResult Then
          PersenAgent = agenFeeFinder.Row.Komisi / 100
          UangMakanDiPBK = agenFeeFinder.Row.PotonganMakanan
          If Not agenFeeFinder.Row.SalesIsNull AndAlso agenFeeFinder.Row.Sales > 0 Then FeeAgen = agenFeeFinder.Row.Sales
        End If

        'harga * komisi setelah dikurangi cash back 6% kalau false
        If tiketFinder.GetDataFilter(String.Format("KodePerjalanan = '{0}' and KodeAgen = '{1}' and len(NomorBangku) < 8 and NamaPenumpang <> 'BAGASI'", Replace(KodePerjalanan, "'", "''"), currAgen.KodeAgen)).IsHasResult Then
          ' The filter keeps passenger tickets only, excluding baggage and seat codes of eight or
          ' more characters; RowCount gives the agent's count and is also added to the trip total.
          JmlTicketTerjual = tiketFinder.RowCount
          penumpang += tiketFinder.RowCount
          For Each currTiket In tiketFinder.Rows
            Dim x As Double = PendapatanBrutoAgen
            PendapatanBrutoAgen = x + currTiket.Harga
          Next

          ' Meal money is deducted only when the flag is exactly "Yes". It lowers the commission
          ' base, but the net at the end subtracts the fee from the undeducted gross.
          If UangMakanDiPBK = "Yes" Then
            PendapatanBrutoAgen1 = PendapatanBrutoAgen - JmlTicketTerjual * UangMakan
          Else
            PendapatanBrutoAgen1 = PendapatanBrutoAgen
          End If

          ' Example: 3 tickets at 100000, UangMakan 10000, flag "Yes", 10% commission, FeeAgen
          ' 5000: gross 300000, after meals 270000, fee 0.1 × (270000 − 15000) = 25500.
          PendapatanBrutoFee = PersenAgent * (PendapatanBrutoAgen1 - JmlTicketTerjual * FeeAgen)

          'hitung handling potongan kelebihan pas uang makan
          If currAgen.KodeAgen = "RDB0000" Or currAgen.KodeAgen = "TRA0000" Then
            ' For the two agent codes checked here, the handling fee is dropped when the pickup
            ' point on tiketFinder.Row has HandlerFee "No"; only that one row's pickup is looked
            ' at.
            If pointFinder.GetDataByKey(tiketFinder.Row.KodePickup).IsHasResult AndAlso pointFinder.Row.HandlerFee = "No" Then
              FeePassenger = 0
            End If
          End If
          ' The per-passenger handling fee lowers the agent's fee: with FeePassenger 2000 the
          ' example fee becomes 25500 − 6000 = 19500.
          PendapatanBrutoFee -= JmlTicketTerjual * FeePassenger

          ' Continuing the example, the net grows by 300000 − 19500 = 280500.
          PendapatanNetto += PendapatanBrutoAgen - PendapatanBrutoFee
        End If

        'hitung bagasi
        If tiketFinder.GetDataFilter(String.Format("KodePerjalanan = '{0}' and KodeAgen = '{1}' and len(NomorBangku) < 8 and NamaPenumpang='BAGASI'", Replace(KodePerjalanan, "'", "''"), currAgen.KodeAgen)).IsHasResult Then
          ' This second GetDataFilter replaces tiketFinder's rows; baggage prices are added to the
          ' net in full with no commission taken.
          For Each currTiket In tiketFinder.Rows
            Dim x As Double = PendapatanNetto
            PendapatanNetto = x + currTiket.Harga
          Next
        End If
      Else
        'pickup point
        sqlRunner.SelectScript(String.Format("select distinct KodeAgen, KodePickup from Process_Tiket where KodePerjalanan = '{0}' And KodeAgen='{1}'", Replace(KodePerjalanan, "'", "''"), currAgen.KodeAgen))
        If Not sqlRunner.RunnerDataSet Is Nothing Then
          If sqlRunner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
            ' For the two fixed agents, tickets are split by pickup point, and each distinct
            ' KodePickup is charged at the rates of the agent registered for that pickup.
            For Each x In sqlRunner.RunnerDataSet.Tables(0).Rows
              ' When no agent is registered for a pickup, its tickets add nothing to the net or to
              ' the passenger count.
              If agen.GetDataFilter(String.Format("KodePickup = '{0}'", x("KodePickup"))).IsHasResult Then
                Dim PendapatanBrutoAgen As Double = 0 'pendapatan kotor sebelum potongan uang makan dan ibu
                Dim PendapatanBrutoAgen1 As Double = 0 'pendapatan dikurangi makan
                Dim JmlTicketTerjual As Integer = 0
                Dim PersenAgent As Double = agen.Row.Komisi / 100
                Dim FeePassenger As Double = agen.Row.HandlingPassenger
                Dim Wilayah As String = agen.Row.Wilayah
                UangMakanDiPBK = agen.Row.FoodFee
                Dim FeeAgen As Double = agen.Row.AgentFee

                If agenFeeFinder.GetDataFilter(String.Format("KodeAgen='{0}' And TipeBusHelper = '{1}'", agen.Row.KodeAgen, TipeBusHelper)).IsHasResult Then
                  PersenAgent = agenFeeFinder.Row.Komisi / 100
                  UangMakanDiPBK = agenFeeFinder.Row.PotonganMakanan
                  If Not agenFeeFinder.Row.SalesIsNull AndAlso agenFeeFinder.Row.Sales > 0 Then FeeAgen = agenFeeFinder.Row.Sales
                End If

                'harga * komisi setelah dikurangi cash back 6% kalau false
                If tiketFinder.GetDataFilter(String.Format("KodePerjalanan = '{0}' and len(NomorBangku) < 8 and NamaPenumpang <> 'BAGASI' and (KodeAgen = '{1}' or (KodeAgen = '{2}' and KodePickup = '{3}'))", Replace(KodePerjalanan, "'", "''"), agen.Row.KodeAgen, currAgen.KodeAgen, x("KodePickup"))).IsHasResult Then
                  ' The matched tickets are those sold by the pickup's agent directly, plus those
                  ' sold by the fixed agent at that pickup.
                  JmlTicketTerjual = tiketFinder.RowCount
                  penumpang += tiketFinder.RowCount
                  For Each currTiket In tiketFinder.Rows
                    Dim i As Double = PendapatanBrutoAgen
                    PendapatanBrutoAgen = i + currTiket.Harga
                  Next

                  If UangMakanDiPBK = "Yes" Then
                    PendapatanBrutoAgen1 = PendapatanBrutoAgen - JmlTicketTerjual * UangMakan
                  Else
                    PendapatanBrutoAgen1 = PendapatanBrutoAgen
                  End If

                  PendapatanBrutoFee = PersenAgent * (PendapatanBrutoAgen1 - JmlTicketTerjual * FeeAgen)
                  'jika merupakan tiket pickup dari nominal nya
                  PendapatanBrutoFee += JmlTicketTerjual * FeePassenger

                  ' Here the handling fee is added to the fee rather than subtracted: the same
                  ' example gives 25500 + 6000 = 31500, and the net grows by 268500.
                  PendapatanNetto += PendapatanBrutoAgen - PendapatanBrutoFee
                End If

                'hitung bagasi
                If tiketFinder.GetDataFilter(String.Format("KodePerjalanan = '{0}' and len(NomorBangku) < 8 and NamaPenumpang = 'BAGASI' and (KodeAgen = '{1}' or (KodeAgen = '{2}' and KodePickup = '{3}'))", Replace(KodePerjalanan, "'", "''"), agen.Row.KodeAgen, currAgen.KodeAgen, x("KodePickup"))).IsHasResult Then
                  ' Baggage for the pickup is added in full, with the same agent-or-pickup match
                  ' used for passengers.
                  For Each currTiket In tiketFinder.Rows
                    Dim i As Double = PendapatanNetto
                    PendapatanNetto = i + currTiket.Harga
                  Next
                End If
              End If
            Next

          End If
        End If
      End If

    Next

    'kalkulasi komisi net income
    TicketSold = penumpang
    ' TicketSold is assigned just before the return, from the passenger count summed over both
    ' branches.
    Return PendapatanNetto
  End Function

End Class
