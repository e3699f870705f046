''' <summary>
''' Keeps cSystemPass objects in a VB Collection under an optional string key, with add, remove,
''' count, indexed lookup and For Each enumeration. The SysPass property holds one cSystemPass
''' created on first read, separate from the collection. A lookup on an empty collection returns
''' Nothing without querying it. Any other lookup error is logged to LogFile and the getter also
''' returns Nothing.
''' </summary>
Public Class colSysPasses
	
	Implements System.Collections.IEnumerable
	
	Private mCol As New Collection
	
	Public Property SysPass() As cSystemPass
		Get 
			If mvarSysPass Is Nothing Then
				mvarSysPass = New cSystemPass
			End If 
			SysPass = mvarSysPass
		End Get 
		Set(ByVal Value As cSystemPass)
			mvarSysPass = Value
		End Set 
	End Property 
	
	Default Public Property Item(ByVal vntIndexKey As Object) As cSystemPass
		Get 
			
			On Error GoTo ErrHandler
			' Skipping the query when the collection is empty avoids a logged error for every
			' lookup made before any pass is added.
			If mCol.Count > 0 Then
				
				Item = mCol.Item(vntIndexKey)
			End If 
			Exit Property 
ErrHandler: 
			PrintLine(LogFile, "*Exception in colSysPasses:Item(" & vntIndexKey & "): " & Err.Description)
			
		End Get 
		Set(ByVal Value As cSystemPass)
			
		End Set 
	End Property 
	
	Public ReadOnly Property Count() As Integer
		Get 
			
			Count = mCol.Count
			
		End Get 
	End Property 
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function 
	
	
	
	Private mvarSysPass As cSystemPass
	
	Public Function Add(ByRef objNewMember As cSystemPass, ByVal sKey As String) As Object
		
		' A Nothing argument is replaced by a new cSystemPass. Because the parameter is ByRef, the
		' caller's variable then points to that same new object.
		If objNewMember Is Nothing Then
			objNewMember = New cSystemPass
		End If 
		' There is no error handler in this method, so a duplicate key raised by Collection.Add
		' reaches the caller, unlike lookup errors.
		If Len(sKey) = 0 Then
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, sKey)
		End If 
		
	End Function 
	
	Public Sub Remove(ByRef vntIndexKey As Object)
		
		mCol.Remove(vntIndexKey)
	End Sub 
	
	Public Sub New()
		MyBase.New()
		
	End Sub 
	
	
End Class
