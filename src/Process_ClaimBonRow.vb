' Holds one record's values in private fields exposed through read/write properties, each paired
' with a read-only check that reports whether the value is unset. RowArray then gathers the
' values, in column order, into an object array for writing to the database, turning most unset
' values into DBNull.Value. The class keeps no other state and needs no call order; properties may
' be set in any order before RowArray is read.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Common
Imports System.Data.SqlClient
#Region "Process_ClaimBonRow Class"
''' <summary>
''' Represents a single row of the "Process_ClaimBon" table.
''' </summary>
Public Class Process_ClaimBonRow
	#Region "Member Variables"
	''' <summary>
	''' Idx is a plain Integer, so it starts at 0 and can never hold Nothing; the reference-type and
	''' Nullable fields below start unset, so their IsNull checks report True until assigned.
	''' </summary>
	Private _Idx As Integer = 0
	Private _CreatedBy As String = Nothing
	''' <summary>
	''' For these Nullable fields, comparing with Is Nothing is true exactly when HasValue is False.
	''' </summary>
	Private _CreatedOn As System.Nullable(Of DateTime) = Nothing
	Private _ModifiedBy As String = Nothing
	Private _ModifiedOn As System.Nullable(Of DateTime) = Nothing
	Private _UserId As String = Nothing
	Private _Tanggal As System.Nullable(Of DateTime) = Nothing
	Private _Latitude As String = Nothing
	Private _Longitude As String = Nothing
	Private _Status As String = Nothing
	Private _Photo As String = Nothing
	Private _TanggalBayar As System.Nullable(Of DateTime) = Nothing
	Private _Nominal As System.Nullable(Of Decimal) = Nothing
	Private _Keterangan As String = Nothing
	
	#End Region

	#Region "Public Properties"
	
	Public Property Idx() As Integer 
		Get
			Return _Idx
		End Get
		Set (Value As Integer)
			_Idx = Value
		End Set
	End Property
	Public ReadOnly Property IdxIsNull() As Boolean
           Get
               ' Boxing the Integer with CObj always yields a non-Nothing object, so this property
               ' returns False for every value of Idx, including 0.
               Return IIf(CObj(Idx) Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property CreatedBy() As String 
		Get
			Return _CreatedBy
		End Get
		Set (Value As String)
			_CreatedBy = Value
		End Set
	End Property
	Public ReadOnly Property CreatedByIsNull() As Boolean
           Get
               ' IIf yields an Object that is converted to Boolean on return; both branches are
               ' constants, so IIf evaluating both arguments has no side effect. An empty string
               ' counts as set, since only Nothing returns True.
               Return IIf(CreatedBy Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property CreatedOn() As System.Nullable(Of DateTime) 
		Get
			Return _CreatedOn
		End Get
		Set (Value As System.Nullable(Of DateTime))
			_CreatedOn = Value
		End Set
	End Property
	Public ReadOnly Property CreatedOnIsNull() As Boolean
           Get
               ' True when CreatedOn has no value, for example on a new row before the setter is
               ' called; the same rule holds for every Nullable check in this class.
               Return IIf(CreatedOn Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property ModifiedBy() As String 
		Get
			Return _ModifiedBy
		End Get
		Set (Value As String)
			_ModifiedBy = Value
		End Set
	End Property
	Public ReadOnly Property ModifiedByIsNull() As Boolean
           Get
               Return IIf(ModifiedBy Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property ModifiedOn() As System.Nullable(Of DateTime) 
		Get
			Return _ModifiedOn
		End Get
		Set (Value As System.Nullable(Of DateTime))
			_ModifiedOn = Value
		End Set
	End Property
	Public ReadOnly Property ModifiedOnIsNull() As Boolean
           Get
               Return IIf(ModifiedOn Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property UserId() As String 
		Get
			Return _UserId
		End Get
		Set (Value As String)
			_UserId = Value
		End Set
	End Property
	Public ReadOnly Property UserIdIsNull() As Boolean
           Get
               Return IIf(UserId Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property Tanggal() As System.Nullable(Of DateTime) 
		Get
			Return _Tanggal
		End Get
		Set (Value As System.Nullable(Of DateTime))
			_Tanggal = Value
		End Set
	End Property
	Public ReadOnly Property TanggalIsNull() As Boolean
           Get
               Return IIf(Tanggal Is Nothing, True, False)
		End Get
	End Property
	
	
	''' <summary>
	''' Latitude and Longitude are kept as strings, so no numeric format or range is checked here.
	''' </summary>
	Public Property Latitude() As String 
		Get
			Return _Latitude
		End Get
		Set (Value As String)
			_Latitude = Value
		End Set
	End Property
	Public ReadOnly Property LatitudeIsNull() As Boolean
           Get
               Return IIf(Latitude Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property Longitude() As String 
		Get
			Return _Longitude
		End Get
		Set (Value As String)
			_Longitude = Value
		End Set
	End Property
	Public ReadOnly Property LongitudeIsNull() As Boolean
           Get
               Return IIf(Longitude Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property Status() As String 
		Get
			Return _Status
		End Get
		Set (Value As String)
			_Status = Value
		End Set
	End Property
	Public ReadOnly Property StatusIsNull() As Boolean
           Get
               Return IIf(Status Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property Photo() As String 
		Get
			Return _Photo
		End Get
		Set (Value As String)
			_Photo = Value
		End Set
	End Property
	Public ReadOnly Property PhotoIsNull() As Boolean
           Get
               Return IIf(Photo Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property TanggalBayar() As System.Nullable(Of DateTime) 
		Get
			Return _TanggalBayar
		End Get
		Set (Value As System.Nullable(Of DateTime))
			_TanggalBayar = Value
		End Set
	End Property
	Public ReadOnly Property TanggalBayarIsNull() As Boolean
           Get
               Return IIf(TanggalBayar Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property Nominal() As System.Nullable(Of Decimal) 
		Get
			Return _Nominal
		End Get
		Set (Value As System.Nullable(Of Decimal))
			_Nominal = Value
		End Set
	End Property
	Public ReadOnly Property NominalIsNull() As Boolean
           Get
               ' A Nominal of 0 has a value, so this returns False; only an unassigned or
               ' Nothing-assigned Nominal returns True.
               Return IIf(Nominal Is Nothing, True, False)
		End Get
	End Property
	
	
	Public Property Keterangan() As String 
		Get
			Return _Keterangan
		End Get
		Set (Value As String)
			_Keterangan = Value
		End Set
	End Property
	Public ReadOnly Property KeteranganIsNull() As Boolean
           Get
               Return IIf(Keterangan Is Nothing, True, False)
		End Get
	End Property
	
	''' <summary>
	''' Creates an array of objects representing this object. The order of the sequence
	''' of the elements matches the sequence of the columns in the Process_ClaimBon
	''' table.
	''' </summary>
	Public ReadOnly Property RowArray() As Object()
		Get
			' Element 0 is always Nothing, whatever Idx holds, so the key slot carries no value.
			' CreatedBy, CreatedOn and UserId are placed as they stand, so an unset one stays
			' Nothing, while every other unset column becomes DBNull.Value. For example, Nominal =
			' 12.5 puts a boxed 12.5 at index 12, and an unset Nominal puts DBNull.Value there;
			' the array always has 14 elements.
			Dim tableArray() As Object = {Nothing, CreatedBy, CreatedOn, IIf(ModifiedBy Is Nothing, DBNull.Value, ModifiedBy), IIf(ModifiedOn Is Nothing, DBNull.Value, ModifiedOn), UserId, IIf(Tanggal Is Nothing, DBNull.Value, Tanggal), IIf(Latitude Is Nothing, DBNull.Value, Latitude), IIf(Longitude Is Nothing, DBNull.Value, Longitude), IIf(Status Is Nothing, DBNull.Value, Status), IIf(Photo Is Nothing, DBNull.Value, Photo), IIf(TanggalBayar Is Nothing, DBNull.Value, TanggalBayar), IIf(Nominal Is Nothing, DBNull.Value, Nominal), IIf(Keterangan Is Nothing, DBNull.Value, Keterangan)}
			
			' A new array is built on each read, so changing its elements does not alter this
			' row's properties.
			Return tableArray
		End Get
	End Property
	#End Region
	
	#Region "Foreign Key Properties"
	#End Region	
	
	
End Class


#End Region	
