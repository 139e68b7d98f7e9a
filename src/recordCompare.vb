Public Class recordCompare
	Implements System.Collections.IComparer
	''' <summary>
	''' Orders records by field 6, then by field 1 when field 6 ties; both arguments must be
	''' basJalvotec.m_PLcsv_dat or the cast throws.
	''' </summary>
	Function Compare(ByVal right As Object, ByVal left As Object) As Integer Implements System.Collections.IComparer.Compare
		If String.Compare(CType(right, basJalvotec.m_PLcsv_dat).strItem(6), CType(left, basJalvotec.m_PLcsv_dat).strItem(6)) > 0 Then
			Return 1
		ElseIf String.Compare(CType(right, basJalvotec.m_PLcsv_dat).strItem(6), CType(left, basJalvotec.m_PLcsv_dat).strItem(6)) < 0 Then
			Return -1
		Else
			If String.Compare(CType(right, basJalvotec.m_PLcsv_dat).strItem(1), CType(left, basJalvotec.m_PLcsv_dat).strItem(1)) > 0 Then
				Return 1
			ElseIf String.Compare(CType(right, basJalvotec.m_PLcsv_dat).strItem(1), CType(left, basJalvotec.m_PLcsv_dat).strItem(1)) < 0 Then
				Return -1
			Else
				Return 0
			End If
		End If
	End Function
End Class
