Imports System.Runtime.CompilerServices

Namespace Melvevan.Libraries.VelviTia.Extensions

    Public Module CommonExtensions

        ''' <summary>
        ''' Returns the passed value if it has one, otherwise the given default value.
        ''' </summary>
        ''' <typeparam name="T">Generic object.</typeparam>
        ''' <param name="value">passes as denulled</param>
        ''' <returns>Generic Object as denulled</returns>
        <Extension()> _
        Public Function SafeValue(Of T As Structure)(ByVal value As Nullable(Of T), Optional ByVal defaultValue As T = Nothing) As T
            ' With no default given, the zero value of T is returned, e.g. 0 for Integer.
            Return If(value.HasValue, value.Value, defaultValue)
        End Function


        ''' <summary>
        ''' Null amounts are skipped. While Val is null, the first non-null amount becomes its
        ''' value: Val Nothing with (Nothing, 5, 3) gives 8.
        ''' </summary>
        <Extension()> _
        Public Sub Increment(ByRef Val As Nullable(Of Integer), ParamArray Amounts() As Nullable(Of Integer))
            For Each Amount As Nullable(Of Integer) In Amounts
                If Val IsNot Nothing Then
                    If Amount IsNot Nothing Then Val += Amount
                Else
                    If Amount IsNot Nothing Then Val = Amount
                End If
            Next
        End Sub
        ''' <summary>
        ''' A null Val takes the first non-null amount as is, not negated: Val Nothing with (5, 2)
        ''' gives 3, not -7.
        ''' </summary>
        <Extension()> _
        Public Sub Decrement(ByRef Val As Nullable(Of Integer), ParamArray Amounts() As Nullable(Of Integer))
            For Each Amount As Nullable(Of Integer) In Amounts
                If Val IsNot Nothing Then
                    If Amount IsNot Nothing Then Val -= Amount
                Else
                    If Amount IsNot Nothing Then Val = Amount
                End If
            Next
        End Sub
        <Extension()> _
        Public Sub Increment(ByRef Val As Nullable(Of Double), ParamArray Amounts() As Nullable(Of Double))
            For Each Amount As Nullable(Of Double) In Amounts
                If Val IsNot Nothing Then
                    If Amount IsNot Nothing Then Val += Amount
                Else
                    If Amount IsNot Nothing Then Val = Amount
                End If
            Next
        End Sub
        <Extension()> _
        Public Sub Decrement(ByRef Val As Nullable(Of Double), ParamArray Amounts() As Nullable(Of Double))
            For Each Amount As Nullable(Of Double) In Amounts
                If Val IsNot Nothing Then
                    If Amount IsNot Nothing Then Val -= Amount
                Else
                    If Amount IsNot Nothing Then Val = Amount
                End If
            Next
        End Sub


        <Extension()> _
        Public Sub Increment(ByRef Val As Nullable(Of Decimal), ParamArray Amounts() As Nullable(Of Decimal))
            For Each Amount As Nullable(Of Decimal) In Amounts
                If Val IsNot Nothing Then
                    If Amount IsNot Nothing Then Val += Amount
                Else
                    If Amount IsNot Nothing Then Val = Amount
                End If
            Next
        End Sub
        <Extension()> _
        Public Sub Decrement(ByRef Val As Nullable(Of Decimal), ParamArray Amounts() As Nullable(Of Decimal))
            For Each Amount As Nullable(Of Decimal) In Amounts
                If Val IsNot Nothing Then
                    If Amount IsNot Nothing Then Val -= Amount
                Else
                    If Amount IsNot Nothing Then Val = Amount
                End If
            Next
        End Sub

        <Extension()> _
        Public Function AsCommaSeparated(lstValues As System.Collections.IList) As String
            ' Each element goes through CType to String, so a null element joins as an empty
            ' field. An element with no String conversion throws InvalidCastException. No space
            ' follows the comma, and an empty list gives an empty string.
            Return String.Join(",", lstValues.Cast(Of Object).Select(Function(element) CType(element, String)).ToArray())
        End Function

        ''' <summary>
        ''' The items as text, joined by sSeparator (AsCommaSeparated with another separator).
        ''' </summary>
        <Extension()>
        Public Function AsCharacterSeparated(lstValues As System.Collections.IList, sSeparator As String) As String
            Return String.Join(sSeparator, lstValues.Cast(Of Object).Select(Function(element) CType(element, String)).ToArray())
        End Function

        ''' <summary>
        ''' Rearranges list items to improve ordering by moving them up one.
        ''' </summary>
        ''' <param name="lst">The list that you're modifying the order of.</param>
        ''' <param name="item">The item that you want to move up in the list.</param>
        ''' <remarks>Item is only moved if it &gt; 0 </remarks>
        <Extension()> _
        Public Sub MoveUp(lst As System.Collections.IList, item As Object)
            ' IndexOf and Remove both act on the first equal item, so with duplicates the first
            ' occurrence moves. [a, b, c] with c gives [a, c, b]. The item at index 0 stays put.
            Dim iOriginalItemsIndex As Integer = lst.IndexOf(item)
            If iOriginalItemsIndex = -1 Then
                Throw New System.ArgumentException("The supplied Item does not exist in the list")
            ElseIf (iOriginalItemsIndex > 0) Then
                ' We need to move the item up to the index above it. Also move the item currently occupying that index down.
                lst.Remove(item)
                lst.Insert(iOriginalItemsIndex - 1, item)
            End If
        End Sub

        ''' <summary>
        ''' Rearranges list items to improve ordering by moving them down one.
        ''' </summary>
        ''' <param name="lst">The list that you're modifying the order of.</param>
        ''' <param name="item">The item that you want to move down in the list.</param>
        ''' <remarks>Item is only moved if it &lt; LastIndex </remarks>
        <Extension()> _
        Public Sub MoveDown(lst As System.Collections.IList, item As Object)
            ' After Remove the following items shift down one, so inserting at the old index + 1
            ' lands after the next item: [a, b, c] with a gives [b, a, c]. The last item stays
            ' put.
            Dim iOriginalItemsIndex As Integer = lst.IndexOf(item)
            If iOriginalItemsIndex = -1 Then
                Throw New System.ArgumentException("The supplied Item does not exist in the list")
            ElseIf iOriginalItemsIndex < (lst.Count - 1) Then
                ' We need to move the item down to the index below it. Also move the item currently occupying that index up.
                lst.Remove(item)
                lst.Insert(iOriginalItemsIndex + 1, item)
            End If
        End Sub

        <Extension()> _
        Function Truncate(sInput As String, iMaxLength As Integer) As String
            If String.IsNullOrEmpty(sInput) Then Return sInput
            ' The ellipsis is added after cutting, so the result can be iMaxLength + 3 long:
            ' "abcdef" with 3 gives "abc...". A negative iMaxLength on non-empty text throws
            ' ArgumentOutOfRangeException.
            If sInput.Length > iMaxLength Then
                Return sInput.Substring(0, iMaxLength) + "..."
            End If
            Return sInput
        End Function

        ''' <summary>
        ''' Wordwraps the given string using platform natural newlines to keep the number of characters on any given line less than or equal to the provided width. 
        ''' </summary>
        ''' <param name="sInput">The string that you want to wordwrap.</param>
        ''' <param name="iWidth">The max length of any given line.</param>
        ''' <returns>Wordwrapped String using platform natural newlines.</returns>
        <Extension()> _
        Function WordWrap(sInput As String, iWidth As Integer) As String
            Dim sChar As String
            Dim iWraplength As Integer
            ' A null sInput throws here; unlike Truncate, null is not passed through.
            If sInput.Length <= iWidth Then
                Return sInput
            Else
                Dim sOutput As String = sInput
                iWraplength = iWidth
                Dim iLineStart As Integer = 0
                ' iWraplength is the index in sOutput up to which the current line is searched,
                ' advanced by iWidth after each line. "aaa bbb ccc" with 5 breaks at index 3, then
                ' at 8 in the grown text, giving "aaa", "bbb" and "ccc".
                While sOutput.Length > iWraplength
                    Dim iLength As Integer = iWraplength
                    Dim bWrapped As Boolean = False
                    ' The scan runs back from the limit to the index after the current line's start,
                    ' so a space at the line's first index is never used as a break.
                    For i As Integer = iLength To iLineStart + 1 Step -1
                        sChar = sOutput.Chars(i)
                        If sChar = " "c Then
                            sOutput = sOutput.Remove(i, 1)
                            sOutput = sOutput.Insert(i, System.Environment.NewLine)
                            iLineStart = i + System.Environment.NewLine.Length
                            iWraplength += iWidth
                            bWrapped = True
                            Exit For
                        End If
                    Next
                    ' With no space in range, the long word is left unbroken, making that line
                    ' wider than iWidth, and the window still moves on by iWidth.
                    If Not bWrapped Then iWraplength += iWidth
                End While
                Return sOutput
            End If
        End Function
    End Module
End Namespace
