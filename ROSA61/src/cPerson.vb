''' <summary>
''' Stores one person's contact details as independent string properties plus a nested cAddress,
''' with no validation or formatting of any value. Each string is Nothing until it is assigned.
''' Address is the only member created on demand. Reading it always yields an object, and changes
''' made to that object stay in this cPerson.
''' </summary>
Public Class cPerson
	
	Private mvarPerson As String
	Public Property PersonName() As String
		Get 
			
			PersonName = mvarPerson
			
		End Get 
		Set(ByVal Value As String)
			
			mvarPerson = Value
			
		End Set 
	End Property 
	
	Private mvarTitle As String
	Public Property Title() As String
		Get 
			
			Title = mvarTitle
			
		End Get 
		Set(ByVal Value As String)
			
			mvarTitle = Value
			
		End Set 
	End Property 
	
	Private mvarPhone_Mobile As String
	Public Property Phone_Mobile() As String
		Get 
			
			Phone_Mobile = mvarPhone_Mobile
			
		End Get 
		Set(ByVal Value As String)
			
			mvarPhone_Mobile = Value
			
		End Set 
	End Property 
	
	Private mvarPhone_Office As String
	Public Property Phone_Office() As String
		Get 
			
			Phone_Office = mvarPhone_Office
			
		End Get 
		Set(ByVal Value As String)
			
			mvarPhone_Office = Value
			
		End Set 
	End Property 
	
	Private mvarPhone_Personal As String
	''' <summary>
	''' The backing field is mvarPhone_Personal, not mvarPhone_Private, so search for both names
	''' when renaming.
	''' </summary>
	Public Property Phone_Private() As String
		Get 
			
			Phone_Private = mvarPhone_Personal
			
		End Get 
		Set(ByVal Value As String)
			
			mvarPhone_Personal = Value
			
		End Set 
	End Property 
	
	Private mvarFAX As String
	Public Property FAX() As String
		Get 
			
			FAX = mvarFAX
			
		End Get 
		Set(ByVal Value As String)
			
			mvarFAX = Value
			
		End Set 
	End Property 
	
	''' <summary>
	''' E_Mail1 and E_Mail2 are independent slots. Neither is checked for format, and nothing
	''' prevents the same address in both.
	''' </summary>
	Private mvarE_Mail1 As String
	Public Property E_Mail1() As String
		Get 
			
			E_Mail1 = mvarE_Mail1
			
		End Get 
		Set(ByVal Value As String)
			
			mvarE_Mail1 = Value
			
		End Set 
	End Property 
	
	Private mvarE_Mail2 As String
	Public Property E_Mail2() As String
		Get 
			
			E_Mail2 = mvarE_Mail2
			
		End Get 
		Set(ByVal Value As String)
			
			mvarE_Mail2 = Value
			
		End Set 
	End Property 
	
	Private mvarAddress As cAddress
	Public Property Address() As cAddress
		Get 
			' Created on first read so callers can set the address fields without a null check. If
			' a caller assigns Nothing, the next read makes a fresh empty cAddress.
			If mvarAddress Is Nothing Then
				mvarAddress = New cAddress
			End If 
			Address = mvarAddress
		End Get 
		Set(ByVal Value As cAddress)
			mvarAddress = Value
		End Set 
	End Property 
	
	''' <summary>
	''' Kept as a string; this class does not check that it is unique.
	''' </summary>
	Private mvarUID As String
	Public Property UID() As String
		Get 
			
			UID = mvarUID
			
		End Get 
		Set(ByVal Value As String)
			
			mvarUID = Value
			
		End Set 
	End Property 
	
	Private mvarCompany As String
	Public Property Company() As String
		Get 
			
			Company = mvarCompany
			
		End Get 
		Set(ByVal Value As String)
			
			mvarCompany = Value
			
		End Set 
	End Property 
	
End Class
