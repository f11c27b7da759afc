Imports System.Configuration

''' <summary>
''' Fixed texts the services compare with and write. _ApiKey is Web.config's "ApiKey" setting.
''' </summary>
Public Module CommonCode
    ''' <summary>
    ''' Read once, when the module is first used. If Web.config has no "ApiKey" setting, the value
    ''' is Nothing.
    ''' </summary>
    Public ReadOnly _ApiKey As String = ConfigurationManager.AppSettings("ApiKey")
    Public Const _Tambah As String = "+"
    Public Const _Spasi As String = " "
    Public Const _StringKosong As String = ""
    Public Const _Yes As String = "Yes"
    Public Const _No As String = "No"
    Public Const _Failed As String = "Failed"
    Public Const _Success As String = "Success"
    Public Const _Strip As String = "-"
    Public Const _NolString As String = "0"
    Public Const _Aktif As String = "Aktif"
    Public Const _Retail As String = "Retail"
    Public Const _B2B As String = "B2B"
    ''' <summary>
    ''' Status codes are two-character strings compared as text, so "1" does not match "01".
    ''' </summary>
    Public Const _Status_01 As String = "01"
    Public Const _Status_02 As String = "02"
    Public Const _Status_03 As String = "03"
    Public Const _Status_04 As String = "04"
    Public Const _Status_05 As String = "05"
    Public Const _Kode_Produk_Paket As String = "PAKET"
    Public Const _Kode_Produk_Dokumen As String = "DOKUMEN"
    ''' <summary>
    ''' These are format patterns for Date.ToString. HH gives the 24-hour clock, and yyyyMMdd gives
    ''' eight digits with no separators.
    ''' </summary>
    Public Const _yyyyMMddHHmmss As String = "yyyy-MM-dd HH:mm:ss"
    Public Const _yyyyMMdd_TanpaStrip As String = "yyyyMMdd"
End Module
