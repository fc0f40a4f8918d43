Public Module System_Collections_Extensions
	''' <summary>
	''' Determines the index of a specific item in a generic collection.
	''' </summary>
	''' <typeparam name="T">The base class or interface used by the generic collection.</typeparam>
	''' <param name="enumerable">The collection to search within.</param>
	''' <param name="item">The item to search for within the collection.</param>
	''' <param name="comparer">The comparison method to test equality within the collection.</param>
	''' <returns>The index of the found item or -1 if not found.</returns>
	<System.Runtime.CompilerServices.Extension()>
	Function IndexOf(Of T)(ByVal enumerable As IEnumerable(Of T), ByVal item As T, Optional ByVal comparer As System.Collections.Generic.IEqualityComparer(Of T) = Nothing) As Integer
		Dim list As System.Collections.Generic.IList(Of T)
		list = TryCast(enumerable, System.Collections.Generic.IList(Of T))
		If list IsNot Nothing Then
			' Without a comparer, an IList answers with its own IndexOf.
			If comparer Is Nothing Then Return list.IndexOf(item)
			For i As Integer = 0 To list.Count - 1
				If comparer.Equals(list(i), item) Then Return i
			Next i
		Else
			comparer = If(comparer, EqualityComparer(Of T).Default)
			' Other sequences are counted first and then read by position. They are therefore
			' enumerated more than once and must give the same items each time.
			Dim count As Integer = Linq.Enumerable.Count(enumerable)
			For i As Integer = 0 To count - 1
				If comparer.Equals(enumerable(i), item) Then
					Return i
				End If
			Next i
		End If
		Return (-1)
	End Function
	''' <summary>
	''' Determines the last index of a specific item in a generic collection.
	''' </summary>
	''' <typeparam name="T">The base class or interface used by the generic collection.</typeparam>
	''' <param name="enumerable">The collection to search within.</param>
	''' <param name="item">The item to search for within the collection.</param>
	''' <param name="comparer">The comparison method to test equality within the collection.</param>
	''' <returns>The last index of the found item or -1 if not found.</returns>
	<System.Runtime.CompilerServices.Extension()>
	Function LastIndexOf(Of T)(ByVal enumerable As IEnumerable(Of T), ByVal item As T, Optional ByVal comparer As System.Collections.Generic.IEqualityComparer(Of T) = Nothing) As Integer
		Dim list As System.Collections.Generic.IList(Of T)
		list = TryCast(enumerable, System.Collections.Generic.IList(Of T))
		If list IsNot Nothing Then
			comparer = If(comparer, EqualityComparer(Of T).Default)
			' Scanning from the end makes the first match the last index.
			For i As Integer = list.Count - 1 To 0 Step (-1)
				If comparer.Equals(list(i), item) Then
					Return i
				End If
			Next i
		Else
			comparer = If(comparer, EqualityComparer(Of T).Default)
			For i As Integer = Linq.Enumerable.Count(enumerable) - 1 To 0 Step (-1)
				If comparer.Equals(enumerable(i), item) Then
					Return i
				End If
			Next i
		End If
		Return (-1)
	End Function
	''' <summary>
	''' Excludes the specified items from a collection
	''' </summary>
	''' <typeparam name="T">The base class or interface of the generic collection.</typeparam>
	''' <param name="enumerable">The collection to process.</param>
	''' <param name="startIndex">The start index to exclude items from.</param>
	''' <param name="count">The total number of items to exclude.</param>
	''' <returns>The collection with the desired items excluded.</returns>
	<System.Runtime.CompilerServices.Extension()>
	Function Exclude(Of T)(ByVal enumerable As IEnumerable(Of T), ByVal startIndex As Integer, Optional ByVal count As Integer = 1) As IEnumerable(Of T)
		' Drops indexes startIndex to startIndex + count - 1, so startIndex 2 with count 3 removes
		' items 2, 3 and 4. A count of zero keeps everything. The filter runs lazily when the
		' result is enumerated.
		Return Linq.Enumerable.Where(enumerable, Function(v, i) i < startIndex OrElse i > startIndex + (count - 1))
	End Function

	''' <summary>
	''' Creates an <see cref="System.Collections.Generic.IEnumerable(Of T)">IEnumerable(Of T)</see> out of an
	''' <see cref="System.Collections.IEnumerable">IEnumerable</see>. This is similar to 
	''' <see cref="Linq.Enumerable.Cast(Of TResult)">IEnumerable.Cast</see>, except
	''' it avoids any type exceptions. This can be used to convert a non-generic enumerable into a LINQ enumerable,
	''' or some other casting or attaching a LINQ operations directly to a non-generic enumerable.
	''' </summary>
	''' <typeparam name="T">The type of object to output.</typeparam>
	''' <param name="input">The <see cref="System.Collections.IEnumerable">IEnumerable</see> to operate on.</param>
	''' <returns>An enumerable collection that can be used with any IEnumberable(Of Object) LINQ operation.</returns>
	<System.Runtime.CompilerServices.Extension()>
	Public Iterator Function AsEnumerable(Of T)(ByVal input As System.Collections.IEnumerable) As IEnumerable(Of T)
		' Each element is converted to T as it is yielded, so a failed conversion shows up during
		' enumeration rather than when this is called.
		For Each obj As T In input
			Yield obj
		Next
	End Function
End Module
