Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The SQL texts of My Project/Resources.resx, one String property per entry.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Public Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("RensaTix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Public ReadOnly Property QueryDaftarTUReferensi() As String
            Get
                Return ResourceManager.GetString("QueryDaftarTUReferensi")
            End Get
        End Property

        Public ReadOnly Property QueryJadwalPerjalanan() As String
            Get
                Return ResourceManager.GetString("QueryJadwalPerjalanan")
            End Get
        End Property

        Public ReadOnly Property QueryJadwalPerjalananApi_1() As String
            Get
                Return ResourceManager.GetString("QueryJadwalPerjalananApi_1")
            End Get
        End Property

        Public ReadOnly Property QueryJadwalPerjalananApi_2() As String
            Get
                Return ResourceManager.GetString("QueryJadwalPerjalananApi_2")
            End Get
        End Property

        Public ReadOnly Property QueryJadwalPerjalananApi_3() As String
            Get
                Return ResourceManager.GetString("QueryJadwalPerjalananApi_3")
            End Get
        End Property

        Public ReadOnly Property QueryKomisiAgen2() As String
            Get
                Return ResourceManager.GetString("QueryKomisiAgen2")
            End Get
        End Property

        Public ReadOnly Property QueryManifestPerjalanan() As String
            Get
                Return ResourceManager.GetString("QueryManifestPerjalanan")
            End Get
        End Property

        Public ReadOnly Property QueryManifestPerjalananDriver() As String
            Get
                Return ResourceManager.GetString("QueryManifestPerjalananDriver")
            End Get
        End Property

        Public ReadOnly Property QueryManifestPerjalananRestoran() As String
            Get
                Return ResourceManager.GetString("QueryManifestPerjalananRestoran")
            End Get
        End Property

        Public ReadOnly Property QuerySPJ_1() As String
            Get
                Return ResourceManager.GetString("QuerySPJ_1")
            End Get
        End Property

        Public ReadOnly Property QuerySPJ_2() As String
            Get
                Return ResourceManager.GetString("QuerySPJ_2")
            End Get
        End Property

        Public ReadOnly Property QuerySPJ_3() As String
            Get
                Return ResourceManager.GetString("QuerySPJ_3")
            End Get
        End Property

        Public ReadOnly Property QueryTicketInformation() As String
            Get
                Return ResourceManager.GetString("QueryTicketInformation")
            End Get
        End Property

        Public ReadOnly Property Query_DestinasiSuratJalan() As String
            Get
                Return ResourceManager.GetString("Query_DestinasiSuratJalan")
            End Get
        End Property

        Public ReadOnly Property Query_DestinationPoint_PengirimanMotor() As String
            Get
                Return ResourceManager.GetString("Query_DestinationPoint_PengirimanMotor")
            End Get
        End Property

        Public ReadOnly Property Query_DestinationPoint_PengirimanPaket() As String
            Get
                Return ResourceManager.GetString("Query_DestinationPoint_PengirimanPaket")
            End Get
        End Property

        Public ReadOnly Property Query_JadwalPerjalanan_Tersedia_PengirimanMotor() As String
            Get
                Return ResourceManager.GetString("Query_JadwalPerjalanan_Tersedia_PengirimanMotor")
            End Get
        End Property

        Public ReadOnly Property Query_JadwalPerjalanan_Tersedia_PengirimanPaket() As String
            Get
                Return ResourceManager.GetString("Query_JadwalPerjalanan_Tersedia_PengirimanPaket")
            End Get
        End Property

        Public ReadOnly Property Query_JadwalTersediaSuratJalan() As String
            Get
                Return ResourceManager.GetString("Query_JadwalTersediaSuratJalan")
            End Get
        End Property

        Public ReadOnly Property Query_KilometerBelumServis() As String
            Get
                Return ResourceManager.GetString("Query_KilometerBelumServis")
            End Get
        End Property

        Public ReadOnly Property Query_KomisiPaketAgen_B2B() As String
            Get
                Return ResourceManager.GetString("Query_KomisiPaketAgen_B2B")
            End Get
        End Property

        Public ReadOnly Property Query_KomisiPaketAgen_Retail() As String
            Get
                Return ResourceManager.GetString("Query_KomisiPaketAgen_Retail")
            End Get
        End Property

        Public ReadOnly Property Query_KomisiPaketKenek() As String
            Get
                Return ResourceManager.GetString("Query_KomisiPaketKenek")
            End Get
        End Property

        Public ReadOnly Property Query_PickupPoint_PengirimanMotor() As String
            Get
                Return ResourceManager.GetString("Query_PickupPoint_PengirimanMotor")
            End Get
        End Property

        Public ReadOnly Property Query_PickupPoint_PengirimanPaket() As String
            Get
                Return ResourceManager.GetString("Query_PickupPoint_PengirimanPaket")
            End Get
        End Property

    End Module

End Namespace
