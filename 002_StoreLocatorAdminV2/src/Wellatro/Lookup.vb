' Groups plain data-holder classes nested inside Lookup: a store record, a configuration of search
' and display settings, an admin user, a web user, the fields of an outgoing email, and a postal
' code with its latitude and longitude. None of them has logic beyond an empty constructor and
' get/set pairs, each reading and writing one private field, so there is no shared state between
' instances and no required call order. Values reach these objects only through their setters, and
' the field initializers are the only defaults. Many properties in Store, User, WebUser, Email and
' EvtaDor have no As clause, so VB types them as Object and converts to the field's type at run
' time when a value is assigned.
Imports System.Data.OleDb

Namespace Wellatro
	''' <summary>
	''' Has no members of its own, only nested classes, so callers name the types through it, as
	''' Lookup.Store or Lookup.Configuration.
	''' </summary>
	Public Class Lookup

		''' <summary>
		''' Holds one store's details. Every property except Categories is declared without a type,
		''' so the getter returns a boxed Object and the setter converts whatever it receives into
		''' the field's String or Integer type.
		''' </summary>
		Public Class Store
			''' <summary>
			''' The constructor does nothing, so a new Store starts with every String field set to
			''' "" and the Integer fields set to 0, because those fields have no initializer.
			''' </summary>
			Public Sub New()
			End Sub
			''' <summary>
			''' Has no initializer, so an ID that was never assigned reads as 0. That is not -1 as
			''' in User.
			''' </summary>
			Private m_ID As Integer
			''' <summary>
			''' Categories is the only Store property with an explicit String type, so assignments
			''' to it are checked as String at compile time rather than converted at run time.
			''' </summary>
			Private m_Categories As String = ""
			Private m_ZipCode As String = ""
			Private m_Name As String = ""
			Private m_Address1 As String = ""
			Private m_Address2 As String = ""
			Private m_City As String = ""
			Private m_State As String = ""
			Private m_Country As String = ""
			Private m_TelNo As String = ""
			Private m_FaxNo As String = ""
			Private m_Email As String = ""
			Private m_Website As String = ""
			Private m_Custom1 As String = ""
			Private m_Custom2 As String = ""
			Private m_Custom3 As String = ""
			Private m_Custom4 As String = ""
			Private m_Custom5 As String = ""
			''' <summary>
			''' Preferred and Hidden are Integers, not Booleans. Assigning True through their
			''' untyped setters stores -1 under VB conversion rules, and False stores 0.
			''' </summary>
			Private m_Preferred As Integer
			Private m_Hidden As Integer
			Private m_UserID As Integer

			''' <summary>
			''' Because the setter's Value is Object, assigning the string "12" stores 12, assigning
			''' Nothing stores 0, and assigning "abc" throws InvalidCastException at the moment of
			''' assignment rather than at compile time.
			''' </summary>
			Public Property ID()
				Get
					Return m_ID
				End Get
				Set(ByVal Value)
					m_ID = Value
				End Set
			End Property
			Public Property Categories() As String
				Get
					Return m_Categories
				End Get
				Set(ByVal Value As String)
					m_Categories = Value
				End Set
			End Property
			''' <summary>
			''' The field is a String but the setter takes Object, so a numeric zip is turned into
			''' text. For example, Integer 2134 is stored as "2134", and a leading zero the caller
			''' never had as text cannot come back. Assigning Nothing stores Nothing, so the ""
			''' initializer does not guarantee a non-null value.
			''' </summary>
			Public Property ZipCode()
				Get
					Return m_ZipCode
				End Get
				Set(ByVal Value)
					m_ZipCode = Value
				End Set
			End Property
			''' <summary>
			''' Like every other untyped String property here, this one stores Nothing unchanged, so
			''' readers that expect "" must allow for Nothing once a caller has assigned it.
			''' </summary>
			Public Property Name()
				Get
					Return m_Name
				End Get
				Set(ByVal Value)
					m_Name = Value
				End Set
			End Property
			Public Property Address1()
				Get
					Return m_Address1
				End Get
				Set(ByVal Value)
					m_Address1 = Value
				End Set
			End Property
			Public Property Address2()
				Get
					Return m_Address2
				End Get
				Set(ByVal Value)
					m_Address2 = Value
				End Set
			End Property
			Public Property City()
				Get
					Return m_City
				End Get
				Set(ByVal Value)
					m_City = Value
				End Set
			End Property
			Public Property State()
				Get
					Return m_State
				End Get
				Set(ByVal Value)
					m_State = Value
				End Set
			End Property
			Public Property Country()
				Get
					Return m_Country
				End Get
				Set(ByVal Value)
					m_Country = Value
				End Set
			End Property
			Public Property TelNo()
				Get
					Return m_TelNo
				End Get
				Set(ByVal Value)
					m_TelNo = Value
				End Set
			End Property
			Public Property FaxNo()
				Get
					Return m_FaxNo
				End Get
				Set(ByVal Value)
					m_FaxNo = Value
				End Set
			End Property
			Public Property Email()
				Get
					Return m_Email
				End Get
				Set(ByVal Value)
					m_Email = Value
				End Set
			End Property
			Public Property Website()
				Get
					Return m_Website
				End Get
				Set(ByVal Value)
					m_Website = Value
				End Set
			End Property
			Public Property Custom1()
				Get
					Return m_Custom1
				End Get
				Set(ByVal Value)
					m_Custom1 = Value
				End Set
			End Property
			Public Property Custom2()
				Get
					Return m_Custom2
				End Get
				Set(ByVal Value)
					m_Custom2 = Value
				End Set
			End Property
			Public Property Custom3()
				Get
					Return m_Custom3
				End Get
				Set(ByVal Value)
					m_Custom3 = Value
				End Set
			End Property
			Public Property Custom4()
				Get
					Return m_Custom4
				End Get
				Set(ByVal Value)
					m_Custom4 = Value
				End Set
			End Property
			Public Property Custom5()
				Get
					Return m_Custom5
				End Get
				Set(ByVal Value)
					m_Custom5 = Value
				End Set
			End Property
			''' <summary>
			''' Returns the Integer boxed as Object, so a caller comparing it to a Boolean relies on
			''' VB's late-bound conversion, in which -1 and any other nonzero value read as True.
			''' </summary>
			Public Property Preferred()
				Get
					Return m_Preferred
				End Get
				Set(ByVal Value)
					m_Preferred = Value
				End Set
			End Property
			Public Property Hidden()
				Get
					Return m_Hidden
				End Get
				Set(ByVal Value)
					m_Hidden = Value
				End Set
			End Property
			''' <summary>
			''' Has no initializer, so it reads 0 until set. It is untyped, so a string such as "7"
			''' converts to 7 on assignment.
			''' </summary>
			Public Property UserID()
				Get
					Return m_UserID
				End Get
				Set(ByVal Value)
					m_UserID = Value
				End Set
			End Property
		End Class

		''' <summary>
		''' Holds the search, display and label settings read by the store locator. Unlike the other
		''' nested classes, every property here declares its type, so values keep their String or
		''' Integer type through both get and set.
		''' </summary>
		Public Class Configuration
			Public Sub New()
			End Sub
			Private m_Email As String = ""
			Private m_Name As String = ""
			Private m_HeadingText As String = ""
			''' <summary>
			''' Every Integer setting in this class except UserID starts at -1, not 0. An instance
			''' whose values were never set therefore reports -1, and code that tests these values
			''' for nonzero treats that default as set.
			''' </summary>
			Private m_DefaultRadius As Integer = -1
			Private m_SystemDefineRadius As Integer = -1
			Private m_DefaultMaxRecord As Integer = -1
			Private m_SystemDefineMaxRecord As Integer = -1
			Private m_Measurement As String = ""
			Private m_CountryCode As String = ""
			Private m_StoreHeader As String = ""
			Private m_DistanceHeader As String = ""
			Private m_EnableZipCode As Integer = -1
			Private m_EnableName As Integer = -1
			Private m_EnableAddress1 As Integer = -1
			Private m_EnableAddress2 As Integer = -1
			Private m_EnableCity As Integer = -1
			Private m_EnableState As Integer = -1
			Private m_EnableCountry As Integer = -1
			Private m_EnableTelNo As Integer = -1
			Private m_EnableFaxNo As Integer = -1
			Private m_EnableEmail As Integer = -1
			Private m_EnableWebSite As Integer = -1
			''' <summary>
			''' EnableCustom1 to EnableCustom5 are Strings, while the other Enable settings are
			''' Integers. Code that reads them must compare text, where "" is the default, rather
			''' than numbers.
			''' </summary>
			Private m_EnableCustom1 As String = ""
			Private m_EnableCustom2 As String = ""
			Private m_EnableCustom3 As String = ""
			Private m_EnableCustom4 As String = ""
			Private m_EnableCustom5 As String = ""
			Private m_EnableCategories As Integer = -1
			Private m_MapQuest As String = ""
			Private m_YahooMap As String = ""
			Private m_GoogleMap As String = ""
			Private m_ShowMap As Integer = -1
			Private m_NewPage As Integer = -1
			Private m_MapText As String = ""
			Private m_Active As Integer = -1
			Private m_AdminMaxRecord As Integer = -1
			Private m_FrontEndMaxRecord As Integer = -1
			Private m_OddColor As String = ""
			Private m_EvenColor As String = ""
			Private m_HeaderColor As String = ""
			Private m_LogoLink As String = ""
			''' <summary>
			''' Has no initializer, so it is 0 by default, unlike the surrounding Integer settings,
			''' which start at -1.
			''' </summary>
			Private m_UserID As Integer
			Private m_CustomZIPCode As String = ""
			Private m_CustomDistance As String = ""
			Private m_CustomMaxRecord As String = ""
			Private m_CustomGo As String = ""
			Private m_CustomAdvanceSearch As String = ""
			Private m_CustomBasicSearch As String = ""
			Private m_CustomCity As String = ""
			Private m_CustomState As String = ""
			Private m_CustomWebSite As String = ""
			Private m_CustomEmail As String = ""
			Private m_CustomTelNo As String = ""
			Private m_CustomFaxNo As String = ""
			Private m_CustomSortBy As String = ""
			Private m_CustomSortDistance As String = ""
			Private m_CustomSortName As String = ""
			Private m_CustomSortAddress As String = ""
			Private m_CustomSortCity As String = ""
			Private m_CustomSortState As String = ""
			Private m_CustomSortCountry As String = ""
			Private m_CustomMiles As String = ""
			Private m_CustomKilometers As String = ""
			Private m_CustomDistanceRange As String = ""
			Private m_CustomMaxRecordRange As String = ""
			Private m_CustomCategories As String = ""
			Private m_MsgZIPCodeEmpty As String = ""
			Private m_MsgResultEmpty As String = ""
			Private m_MsgMissingParam As String = ""

			Public Property Email() As String
				Get
					Return m_Email
				End Get
				Set(ByVal Value As String)
					m_Email = Value
				End Set
			End Property
			Public Property Name() As String
				Get
					Return m_Name
				End Get
				Set(ByVal Value As String)
					m_Name = Value
				End Set
			End Property
			Public Property HeadingText() As String
				Get
					Return m_HeadingText
				End Get
				Set(ByVal Value As String)
					m_HeadingText = Value
				End Set
			End Property
			''' <summary>
			''' DefaultRadius and SystemDefineRadius are separate fields with no link between them.
			''' The setter accepts any Integer, including negatives and values above the other
			''' setting, without clamping.
			''' </summary>
			Public Property DefaultRadius() As Integer
				Get
					Return m_DefaultRadius
				End Get
				Set(ByVal Value As Integer)
					m_DefaultRadius = Value
				End Set
			End Property
			Public Property SystemDefineRadius() As Integer
				Get
					Return m_SystemDefineRadius
				End Get
				Set(ByVal Value As Integer)
					m_SystemDefineRadius = Value
				End Set
			End Property
			''' <summary>
			''' DefaultMaxRecord, SystemDefineMaxRecord, AdminMaxRecord and FrontEndMaxRecord are
			''' four independent values. Nothing here keeps one within the bounds of another.
			''' </summary>
			Public Property DefaultMaxRecord() As Integer
				Get
					Return m_DefaultMaxRecord
				End Get
				Set(ByVal Value As Integer)
					m_DefaultMaxRecord = Value
				End Set
			End Property
			Public Property SystemDefineMaxRecord() As Integer
				Get
					Return m_SystemDefineMaxRecord
				End Get
				Set(ByVal Value As Integer)
					m_SystemDefineMaxRecord = Value
				End Set
			End Property
			''' <summary>
			''' Stored as free text with no check against a fixed set of units. The "" default
			''' matches no particular unit.
			''' </summary>
			Public Property Measurement() As String
				Get
					Return m_Measurement
				End Get
				Set(ByVal Value As String)
					m_Measurement = Value
				End Set
			End Property
			Public Property CountryCode() As String
				Get
					Return m_CountryCode
				End Get
				Set(ByVal Value As String)
					m_CountryCode = Value
				End Set
			End Property
			Public Property StoreHeader() As String
				Get
					Return m_StoreHeader
				End Get
				Set(ByVal Value As String)
					m_StoreHeader = Value
				End Set
			End Property
			Public Property DistanceHeader() As String
				Get
					Return m_DistanceHeader
				End Get
				Set(ByVal Value As String)
					m_DistanceHeader = Value
				End Set
			End Property
			''' <summary>
			''' Stored as an Integer flag. Nothing restricts the value to 0 or 1, so any Integer,
			''' including the -1 default, passes through unchanged.
			''' </summary>
			Public Property EnableZipCode() As Integer
				Get
					Return m_EnableZipCode
				End Get
				Set(ByVal Value As Integer)
					m_EnableZipCode = Value
				End Set
			End Property
			Public Property EnableName() As Integer
				Get
					Return m_EnableName
				End Get
				Set(ByVal Value As Integer)
					m_EnableName = Value
				End Set
			End Property
			Public Property EnableAddress1() As Integer
				Get
					Return m_EnableAddress1
				End Get
				Set(ByVal Value As Integer)
					m_EnableAddress1 = Value
				End Set
			End Property
			Public Property EnableAddress2() As Integer
				Get
					Return m_EnableAddress2
				End Get
				Set(ByVal Value As Integer)
					m_EnableAddress2 = Value
				End Set
			End Property
			Public Property EnableCity() As Integer
				Get
					Return m_EnableCity
				End Get
				Set(ByVal Value As Integer)
					m_EnableCity = Value
				End Set
			End Property
			Public Property EnableState() As Integer
				Get
					Return m_EnableState
				End Get
				Set(ByVal Value As Integer)
					m_EnableState = Value
				End Set
			End Property
			Public Property EnableCountry() As Integer
				Get
					Return m_EnableCountry
				End Get
				Set(ByVal Value As Integer)
					m_EnableCountry = Value
				End Set
			End Property
			Public Property EnableTelNo() As Integer
				Get
					Return m_EnableTelNo
				End Get
				Set(ByVal Value As Integer)
					m_EnableTelNo = Value
				End Set
			End Property
			Public Property EnableFaxNo() As Integer
				Get
					Return m_EnableFaxNo
				End Get
				Set(ByVal Value As Integer)
					m_EnableFaxNo = Value
				End Set
			End Property
			Public Property EnableEmail() As Integer
				Get
					Return m_EnableEmail
				End Get
				Set(ByVal Value As Integer)
					m_EnableEmail = Value
				End Set
			End Property
			Public Property EnableWebSite() As Integer
				Get
					Return m_EnableWebSite
				End Get
				Set(ByVal Value As Integer)
					m_EnableWebSite = Value
				End Set
			End Property
			Public Property EnableCustom1() As String
				Get
					Return m_EnableCustom1
				End Get
				Set(ByVal Value As String)
					m_EnableCustom1 = Value
				End Set
			End Property
			Public Property EnableCustom2() As String
				Get
					Return m_EnableCustom2
				End Get
				Set(ByVal Value As String)
					m_EnableCustom2 = Value
				End Set
			End Property
			Public Property EnableCustom3() As String
				Get
					Return m_EnableCustom3
				End Get
				Set(ByVal Value As String)
					m_EnableCustom3 = Value
				End Set
			End Property
			Public Property EnableCustom4() As String
				Get
					Return m_EnableCustom4
				End Get
				Set(ByVal Value As String)
					m_EnableCustom4 = Value
				End Set
			End Property
			Public Property EnableCustom5() As String
				Get
					Return m_EnableCustom5
				End Get
				Set(ByVal Value As String)
					m_EnableCustom5 = Value
				End Set
			End Property
			Public Property EnableCategories() As Integer
				Get
					Return m_EnableCategories
				End Get
				Set(ByVal Value As Integer)
					m_EnableCategories = Value
				End Set
			End Property
			''' <summary>
			''' MapQuest, YahooMap and GoogleMap are independent strings. All three may be set at
			''' once, and this class applies no precedence between them.
			''' </summary>
			Public Property MapQuest() As String
				Get
					Return m_MapQuest
				End Get
				Set(ByVal Value As String)
					m_MapQuest = Value
				End Set
			End Property
			Public Property YahooMap() As String
				Get
					Return m_YahooMap
				End Get
				Set(ByVal Value As String)
					m_YahooMap = Value
				End Set
			End Property
			Public Property GoogleMap() As String
				Get
					Return m_GoogleMap
				End Get
				Set(ByVal Value As String)
					m_GoogleMap = Value
				End Set
			End Property
			''' <summary>
			''' ShowMap and NewPage are Integer flags that start at -1 like the other numeric
			''' settings, so they read nonzero until a caller assigns them.
			''' </summary>
			Public Property ShowMap() As Integer
				Get
					Return m_ShowMap
				End Get
				Set(ByVal Value As Integer)
					m_ShowMap = Value
				End Set
			End Property
			Public Property NewPage() As Integer
				Get
					Return m_NewPage
				End Get
				Set(ByVal Value As Integer)
					m_NewPage = Value
				End Set
			End Property
			Public Property MapText() As String
				Get
					Return m_MapText
				End Get
				Set(ByVal Value As String)
					m_MapText = Value
				End Set
			End Property
			Public Property Active() As Integer
				Get
					Return m_Active
				End Get
				Set(ByVal Value As Integer)
					m_Active = Value
				End Set
			End Property
			Public Property AdminMaxRecord() As Integer
				Get
					Return m_AdminMaxRecord
				End Get
				Set(ByVal Value As Integer)
					m_AdminMaxRecord = Value
				End Set
			End Property
			Public Property FrontEndMaxRecord() As Integer
				Get
					Return m_FrontEndMaxRecord
				End Get
				Set(ByVal Value As Integer)
					m_FrontEndMaxRecord = Value
				End Set
			End Property
			''' <summary>
			''' The colour settings are kept as plain strings and are not parsed or validated, so
			''' any text the caller assigns is returned unchanged.
			''' </summary>
			Public Property OddColor() As String
				Get
					Return m_OddColor
				End Get
				Set(ByVal Value As String)
					m_OddColor = Value
				End Set
			End Property
			Public Property EvenColor() As String
				Get
					Return m_EvenColor
				End Get
				Set(ByVal Value As String)
					m_EvenColor = Value
				End Set
			End Property
			Public Property HeaderColor() As String
				Get
					Return m_HeaderColor
				End Get
				Set(ByVal Value As String)
					m_HeaderColor = Value
				End Set
			End Property
			Public Property LogoLink() As String
				Get
					Return m_LogoLink
				End Get
				Set(ByVal Value As String)
					m_LogoLink = Value
				End Set
			End Property
			Public Property UserID() As Integer
				Get
					Return m_UserID
				End Get
				Set(ByVal Value As Integer)
					m_UserID = Value
				End Set
			End Property
			''' <summary>
			''' The Custom settings hold label texts, each starting as "". An empty string comes
			''' back as "", not as a fallback label, because this class supplies none.
			''' </summary>
			Public Property CustomZIPCode() As String
				Get
					Return m_CustomZIPCode
				End Get
				Set(ByVal Value As String)
					m_CustomZIPCode = Value
				End Set
			End Property
			Public Property CustomDistance() As String
				Get
					Return m_CustomDistance
				End Get
				Set(ByVal Value As String)
					m_CustomDistance = Value
				End Set
			End Property
			Public Property CustomMaxRecord() As String
				Get
					Return m_CustomMaxRecord
				End Get
				Set(ByVal Value As String)
					m_CustomMaxRecord = Value
				End Set
			End Property
			Public Property CustomGo() As String
				Get
					Return m_CustomGo
				End Get
				Set(ByVal Value As String)
					m_CustomGo = Value
				End Set
			End Property
			Public Property CustomAdvanceSearch() As String
				Get
					Return m_CustomAdvanceSearch
				End Get
				Set(ByVal Value As String)
					m_CustomAdvanceSearch = Value
				End Set
			End Property
			Public Property CustomBasicSearch() As String
				Get
					Return m_CustomBasicSearch
				End Get
				Set(ByVal Value As String)
					m_CustomBasicSearch = Value
				End Set
			End Property
			Public Property CustomCity() As String
				Get
					Return m_CustomCity
				End Get
				Set(ByVal Value As String)
					m_CustomCity = Value
				End Set
			End Property
			Public Property CustomState() As String
				Get
					Return m_CustomState
				End Get
				Set(ByVal Value As String)
					m_CustomState = Value
				End Set
			End Property
			Public Property CustomWebSite() As String
				Get
					Return m_CustomWebSite
				End Get
				Set(ByVal Value As String)
					m_CustomWebSite = Value
				End Set
			End Property
			Public Property CustomEmail() As String
				Get
					Return m_CustomEmail
				End Get
				Set(ByVal Value As String)
					m_CustomEmail = Value
				End Set
			End Property
			Public Property CustomTelNo() As String
				Get
					Return m_CustomTelNo
				End Get
				Set(ByVal Value As String)
					m_CustomTelNo = Value
				End Set
			End Property
			Public Property CustomFaxNo() As String
				Get
					Return m_CustomFaxNo
				End Get
				Set(ByVal Value As String)
					m_CustomFaxNo = Value
				End Set
			End Property
			Public Property CustomSortBy() As String
				Get
					Return m_CustomSortBy
				End Get
				Set(ByVal Value As String)
					m_CustomSortBy = Value
				End Set
			End Property
			Public Property CustomSortDistance() As String
				Get
					Return m_CustomSortDistance
				End Get
				Set(ByVal Value As String)
					m_CustomSortDistance = Value
				End Set
			End Property
			Public Property CustomSortName() As String
				Get
					Return m_CustomSortName
				End Get
				Set(ByVal Value As String)
					m_CustomSortName = Value
				End Set
			End Property
			Public Property CustomSortAddress() As String
				Get
					Return m_CustomSortAddress
				End Get
				Set(ByVal Value As String)
					m_CustomSortAddress = Value
				End Set
			End Property
			Public Property CustomSortCity() As String
				Get
					Return m_CustomSortCity
				End Get
				Set(ByVal Value As String)
					m_CustomSortCity = Value
				End Set
			End Property
			Public Property CustomSortState() As String
				Get
					Return m_CustomSortState
				End Get
				Set(ByVal Value As String)
					m_CustomSortState = Value
				End Set
			End Property
			Public Property CustomSortCountry() As String
				Get
					Return m_CustomSortCountry
				End Get
				Set(ByVal Value As String)
					m_CustomSortCountry = Value
				End Set
			End Property
			Public Property CustomMiles() As String
				Get
					Return m_CustomMiles
				End Get
				Set(ByVal Value As String)
					m_CustomMiles = Value
				End Set
			End Property
			Public Property CustomKilometers() As String
				Get
					Return m_CustomKilometers
				End Get
				Set(ByVal Value As String)
					m_CustomKilometers = Value
				End Set
			End Property
			''' <summary>
			''' Holds the distance range as a single string. This class does not split or parse it
			''' into numbers, so any format is left to the code that reads it.
			''' </summary>
			Public Property CustomDistanceRange() As String
				Get
					Return m_CustomDistanceRange
				End Get
				Set(ByVal Value As String)
					m_CustomDistanceRange = Value
				End Set
			End Property
			Public Property CustomMaxRecordRange() As String
				Get
					Return m_CustomMaxRecordRange
				End Get
				Set(ByVal Value As String)
					m_CustomMaxRecordRange = Value
				End Set
			End Property
			Public Property CustomCategories() As String
				Get
					Return m_CustomCategories
				End Get
				Set(ByVal Value As String)
					m_CustomCategories = Value
				End Set
			End Property
			''' <summary>
			''' The Msg settings start empty, so code that shows them unset displays nothing.
			''' </summary>
			Public Property MsgZIPCodeEmpty() As String
				Get
					Return m_MsgZIPCodeEmpty
				End Get
				Set(ByVal Value As String)
					m_MsgZIPCodeEmpty = Value
				End Set
			End Property
			Public Property MsgResultEmpty() As String
				Get
					Return m_MsgResultEmpty
				End Get
				Set(ByVal Value As String)
					m_MsgResultEmpty = Value
				End Set
			End Property
			Public Property MsgMissingParam() As String
				Get
					Return m_MsgMissingParam
				End Get
				Set(ByVal Value As String)
					m_MsgMissingParam = Value
				End Set
			End Property
		End Class

		''' <summary>
		''' Holds one admin user. UserID and IsActive start at -1, so a User that was never filled
		''' differs from one loaded with ID 0. All four properties are untyped and convert on
		''' assignment.
		''' </summary>
		Public Class User
			Public Sub New()
			End Sub
			Private m_UserID As Integer = -1
			Private m_UserName As String = ""
			Private m_UserPassword As String = ""
			Private m_IsActive As Integer = -1

			Public Property UserID()
				Get
					Return m_UserID
				End Get
				Set(ByVal Value)
					m_UserID = Value
				End Set
			End Property
			Public Property UserName()
				Get
					Return m_UserName
				End Get
				Set(ByVal Value)
					m_UserName = Value
				End Set
			End Property
			''' <summary>
			''' Stores whatever it is given without change. Setting it to Nothing leaves the field
			''' Nothing, not "".
			''' </summary>
			Public Property UserPassword()
				Get
					Return m_UserPassword
				End Get
				Set(ByVal Value)
					m_UserPassword = Value
				End Set
			End Property
			''' <summary>
			''' The field is Integer, so assigning True stores -1 and assigning False stores 0, and
			''' the getter hands back that Integer boxed as Object.
			''' </summary>
			Public Property IsActive()
				Get
					Return m_IsActive
				End Get
				Set(ByVal Value)
					m_IsActive = Value
				End Set
			End Property
		End Class

		''' <summary>
		''' Holds one registered web user's contact details. WebUserID has no initializer and starts
		''' at 0, while IsActive starts at -1, so the two defaults differ.
		''' </summary>
		Public Class WebUser
			Public Sub New()
			End Sub
			Private m_WebUserID As Integer
			Private m_WebUserEmail As String = ""
			Private m_WebUserPassword As String = ""
			Private m_WebUserName As String = ""
			Private m_Address1 As String = ""
			Private m_Address2 As String = ""
			Private m_City As String = ""
			Private m_State As String = ""
			Private m_Country As String = ""
			Private m_TelNo As String = ""
			Private m_FaxNo As String = ""
			Private m_CompanyName As String = ""
			Private m_IsActive As Integer = -1

			''' <summary>
			''' The setter converts its Object value to Integer. A non-numeric string throws
			''' InvalidCastException when assigned.
			''' </summary>
			Public Property WebUserID()
				Get
					Return m_WebUserID
				End Get
				Set(ByVal Value)
					m_WebUserID = Value
				End Set
			End Property
			Public Property WebUserEmail()
				Get
					Return m_WebUserEmail
				End Get
				Set(ByVal Value)
					m_WebUserEmail = Value
				End Set
			End Property
			Public Property WebUserPassword()
				Get
					Return m_WebUserPassword
				End Get
				Set(ByVal Value)
					m_WebUserPassword = Value
				End Set
			End Property
			Public Property WebUserName()
				Get
					Return m_WebUserName
				End Get
				Set(ByVal Value)
					m_WebUserName = Value
				End Set
			End Property
			Public Property Address1()
				Get
					Return m_Address1
				End Get
				Set(ByVal Value)
					m_Address1 = Value
				End Set
			End Property
			Public Property Address2()
				Get
					Return m_Address2
				End Get
				Set(ByVal Value)
					m_Address2 = Value
				End Set
			End Property
			Public Property City()
				Get
					Return m_City
				End Get
				Set(ByVal Value)
					m_City = Value
				End Set
			End Property
			Public Property State()
				Get
					Return m_State
				End Get
				Set(ByVal Value)
					m_State = Value
				End Set
			End Property
			Public Property Country()
				Get
					Return m_Country
				End Get
				Set(ByVal Value)
					m_Country = Value
				End Set
			End Property
			Public Property TelNo()
				Get
					Return m_TelNo
				End Get
				Set(ByVal Value)
					m_TelNo = Value
				End Set
			End Property
			Public Property FaxNo()
				Get
					Return m_FaxNo
				End Get
				Set(ByVal Value)
					m_FaxNo = Value
				End Set
			End Property
			Public Property CompanyName()
				Get
					Return m_CompanyName
				End Get
				Set(ByVal Value)
					m_CompanyName = Value
				End Set
			End Property
			Public Property IsActive()
				Get
					Return m_IsActive
				End Get
				Set(ByVal Value)
					m_IsActive = Value
				End Set
			End Property
		End Class

		''' <summary>
		''' Holds the fields of one email as strings, each starting as "". This class does not split
		''' or check address lists, so a field holding several addresses keeps them as one string.
		''' </summary>
		Public Class Email
			Public Sub New()
			End Sub
			Private m_Send_To As String = ""
			Private m_Cc As String = ""
			Private m_Bcc As String = ""
			Private m_From As String = ""
			Private m_Reply_To As String = ""
			Private m_Subject As String = ""
			Private m_Body As String = ""
			Private m_Attachment_Path As String = ""

			''' <summary>
			''' The field is a String, so whatever is assigned is converted to text. Assigning
			''' Nothing stores Nothing rather than "".
			''' </summary>
			Public Property Send_To()
				Get
					Return m_Send_To
				End Get
				Set(ByVal Value)
					m_Send_To = Value
				End Set
			End Property
			Public Property Cc()
				Get
					Return m_Cc
				End Get
				Set(ByVal Value)
					m_Cc = Value
				End Set
			End Property
			Public Property Bcc()
				Get
					Return m_Bcc
				End Get
				Set(ByVal Value)
					m_Bcc = Value
				End Set
			End Property
			Public Property From()
				Get
					Return m_From
				End Get
				Set(ByVal Value)
					m_From = Value
				End Set
			End Property
			Public Property Reply_To()
				Get
					Return m_Reply_To
				End Get
				Set(ByVal Value)
					m_Reply_To = Value
				End Set
			End Property
			Public Property Subject()
				Get
					Return m_Subject
				End Get
				Set(ByVal Value)
					m_Subject = Value
				End Set
			End Property
			Public Property Body()
				Get
					Return m_Body
				End Get
				Set(ByVal Value)
					m_Body = Value
				End Set
			End Property
			''' <summary>
			''' Holds a single path string. Only one attachment can be recorded, and the path is not
			''' checked for existence here.
			''' </summary>
			Public Property Attachment_Path()
				Get
					Return m_Attachment_Path
				End Get
				Set(ByVal Value)
					m_Attachment_Path = Value
				End Set
			End Property
		End Class


		''' <summary>
		''' Pairs a zip code string with a latitude and longitude stored as Single.
		''' </summary>
		Public Class EvtaDor
			Public Sub New()
			End Sub
			Private m_Zip_Code As String = ""
			''' <summary>
			''' Single keeps about seven significant digits. A Double such as 40.7127753 assigned
			''' through the untyped setter is narrowed to about 40.71278, so precision beyond that
			''' is lost when stored.
			''' </summary>
			Private m_Latitude As Single
			Private m_Longitude As Single

			Public Property Zip_Code()
				Get
					Return m_Zip_Code
				End Get
				Set(ByVal Value)
					m_Zip_Code = Value
				End Set
			End Property
			''' <summary>
			''' The untyped setter converts strings such as "40.5" to Single but applies no range
			''' check. A value such as 200 is stored as given, and a non-numeric string throws
			''' InvalidCastException.
			''' </summary>
			Public Property Latitude()
				Get
					Return m_Latitude
				End Get
				Set(ByVal Value)
					m_Latitude = Value
				End Set
			End Property
			Public Property Longitude()
				Get
					Return m_Longitude
				End Get
				Set(ByVal Value)
					m_Longitude = Value
				End Set
			End Property
		End Class

	End Class

End Namespace
