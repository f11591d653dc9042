Imports PLCCEGenerator

Namespace Global.PLCSearchEngine

    ''' <summary>
    ''' The Chounnat and the Royal word lists, each word filed under its CE key, so that a lookup by
    ''' key also finds the words that a misspelling was meant to be.
    ''' </summary>
    Public Class KhmerDictionary
        Private chounnat As New Hashtable, royal As New Hashtable

        Public Sub New(ByVal chounnatWords As String(), ByVal royalWords As String())
            Dim ceGen As New CEGenerator
            For Each w As String In chounnatWords
                addWord(chounnat, ceGen.generateCE(w), w)
            Next
            For Each w As String In royalWords
                addWord(royal, ceGen.generateCE(w), w)
            Next
        End Sub

        Private Sub addWord(ByVal list As Hashtable, ByVal ce As String, ByVal word As String)
            If Not list.ContainsKey(ce) Then list(ce) = New ArrayList
            If Not CType(list(ce), ArrayList).Contains(word) Then CType(list(ce), ArrayList).Add(word)
        End Sub

        Public Function existCEInChounnat(ByVal ce As String) As Boolean
            Return chounnat.ContainsKey(ce)
        End Function

        Public Function existWordInChounnat(ByVal ce As String, ByVal word As String) As Boolean
            Return chounnat.ContainsKey(ce) AndAlso CType(chounnat(ce), ArrayList).Contains(word)
        End Function

        Public Function existCEInChAndRoyal(ByVal ce As String) As Boolean
            Return chounnat.ContainsKey(ce) OrElse royal.ContainsKey(ce)
        End Function

        Public Function existWordInChAndRoyal(ByVal ce As String, ByVal word As String) As Boolean
            Return existWordInChounnat(ce, word) OrElse (royal.ContainsKey(ce) AndAlso CType(royal(ce), ArrayList).Contains(word))
        End Function

        ''' <summary>
        ''' The words of both lists under this key, each once; Nothing when no word has it.
        ''' </summary>
        Public Function getWordsFromChAndRoyal(ByVal ce As String) As KhmerWord()
            Dim words As New ArrayList
            For Each list As Hashtable In New Hashtable() {chounnat, royal}
                If list.ContainsKey(ce) Then
                    For Each w As String In CType(list(ce), ArrayList)
                        If Not words.Contains(w) Then words.Add(w)
                    Next
                End If
            Next
            If words.Count = 0 Then Return Nothing
            Dim result(words.Count - 1) As KhmerWord
            For i As Int32 = 0 To words.Count - 1
                result(i) = New KhmerWord(CStr(words(i)))
            Next
            Return result
        End Function
    End Class

End Namespace
