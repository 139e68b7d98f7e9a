''' <summary>
''' Provides VB-style Left, Mid, Right, LenB and MidB helpers with 1-based Mid positions; LenB and
''' MidB measure and cut text as Shift_JIS bytes, where a double-byte character counts as two.
''' </summary>
Public Class VBStrings
	Public Shared Function Left(stTarget As String, iLength As Integer) As String
		If iLength > stTarget.Length Then
			Return stTarget
		Else
			Return stTarget.Substring(0, iLength)
		End If
	End Function
	Public Shared Function Mid(stTarget As String, iStart As Integer) As String
		If iStart > stTarget.Length Then Return String.Empty
		Return stTarget.Substring(iStart - 1)
	End Function
	Public Shared Function Mid(stTarget As String, iStart As Integer, iLength As Integer) As String
		If iStart > stTarget.Length Then Return String.Empty
		' Clamps at the end: "abcde" from 4 for 5 gives 8 > 5, so "de" is returned.
		If iStart + iLength - 1 > stTarget.Length Then
			Return stTarget.Substring(iStart - 1)
		Else
			Return stTarget.Substring(iStart - 1, iLength)
		End If
	End Function
	Public Shared Function Right(stTarget As String, iLength As Integer) As String
		If iLength > stTarget.Length Then
			Return stTarget
		Else
			Return stTarget.Substring(stTarget.Length - iLength)
		End If
	End Function
	Public Shared Function LenB(stTarget As String) As Integer
		Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
	End Function
	Public Shared Function MidB(str As String, Start As Integer, Optional Length As Integer = Nothing) As String
		If str = "" Then Return ""

		'文字列の長さを超えないか、調べる
		If Length = Nothing OrElse
			LenB(str) - Start + 1 < Length Then
			' An omitted Length arrives as 0, and it or an overlong one becomes the bytes left,
			' e.g. 4 bytes from Start 2 gives 3.
			Length = LenB(str) - Start + 1 '長さを標準にする
		End If
		If Length <= 0 Then Return ""

		'取り出してStringにする
		With System.Text.Encoding.GetEncoding("Shift-JIS")
			Dim buf(Length - 1) As Byte
			' Start is 1-based, so copying begins at byte index Start - 1.
			Array.Copy(.GetBytes(str), Start - 1, buf, 0, Length)
			Dim Result As String = .GetString(buf)

			'buf、最後の文字列が途中で切れているかもしれない
			Dim idx As Integer = LenB(Result)

			' When re-encoding the decoded text needs one byte more than was copied, the slice
			' ended partway through a character, so its last character is dropped.
			If Asc(Microsoft.VisualBasic.Right(Result, 1)) = 0 Then
				'最後の文字が"\0"なら切り取る
				Return (Result.Substring(0, Result.Length - 1))
			ElseIf Length = idx - 1 Then
				'最後の文字列が2バイト文字で半分に
				'切れているなら1バイト分切り取る
				Return (Result.Substring(0, Result.Length - 1))
			Else
				'文字列は途中で切れていない
				Return Result
			End If
		End With 'Shift-Jisで処理
	End Function
End Class
