''' <summary>
''' Wraps a VB Collection of cWater streams that can be added under an optional string key, then
''' looked up by key or position, removed, counted and enumerated with For Each. The Stream property
''' holds one separate cWater built in the constructor, and it is never placed in the collection.
''' Errors from a lookup are written to LogFile instead of being raised.
''' </summary>
Public Class colStream
	
	Implements System.Collections.IEnumerable
	
	Private mCol As New Collection
	
	Public Property Stream() As cWater
		Get 
			Return mvarStream
		End Get 
		Set(ByVal Value As cWater)
			mvarStream = Value
		End Set 
	End Property 
	
	Default Public Property Item(ByVal vntIndexKey As Object) As cWater
		Get 
			Try
				' Collection.Item takes either a 1-based position or a string key. A missing key
				' or an out-of-range index throws, the catch below logs it, and the getter then
				' returns Nothing.
				Item = mCol.Item(vntIndexKey)
			Catch ex As Exception
				PrintLine(LogFile, "*Exception in colStream:Item: " & ex.Message)
			End Try
		End Get 
		Set(ByVal Value As cWater)
			
		End Set 
	End Property 
	
	Public ReadOnly Property Count() As Integer
		Get 
			
			Count = mCol.Count
			
		End Get 
	End Property 
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		' The enumerator walks the streams in the order they were added.
		GetEnumerator = mCol.GetEnumerator
	End Function 
	
	
	
	Private mvarStream As cWater
	
	Public Function Add(ByRef objNewMember As cWater, ByRef sKey As String) As Object
		
		On Error GoTo ErrHandler
		' With an empty key the stream can be reached only by position. Any error in Add, such as
		' a duplicate key, is raised to the caller.
		If Len(sKey) = 0 Then
			mCol.Add(objNewMember)
		Else
			mCol.Add(objNewMember, sKey)
		End If
		
		Exit Function 
ErrHandler: 
		' Raising again with the original number, source and description passes the Collection
		' error on unchanged.
		Err.Raise(Err.Number, Err.Source, Err.Description)
	End Function 
	
	Public Sub Remove(ByRef vntIndexKey As Object)
		
		mCol.Remove(vntIndexKey)
	End Sub 
	
	Public Sub New()
		MyBase.New()
		' Built here with a label string, so Stream is not Nothing until a caller assigns it.
		mvarStream = New cWater("colStream:Stream")
		
	End Sub 
	
End Class
