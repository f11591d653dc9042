Namespace Global.PLCSearchEngine

    ''' <summary>
    ''' Bigram counts of a segmented corpus: one sentence a line, words separated by spaces, each
    ''' line read as &lt;BOS&gt; w1 … wn &lt;EOS&gt;.
    ''' </summary>
    Public Class BigramCorpus
        ' "w1 w2" -> count; w -> distinct followers; w -> pairs that begin with w; w -> True
        Private bigrams As New Hashtable, types As New Hashtable, tokens As New Hashtable, words As New Hashtable

        Public Sub New(ByVal sentences As String())
            For Each sentence As String In sentences
                Dim w As String() = ("<BOS> " & sentence & " <EOS>").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                For i As Int32 = 1 To w.Length - 1
                    Dim pair As String = w(i - 1) & " " & w(i)
                    If CInt(bigrams(pair)) = 0 Then types(w(i - 1)) = CInt(types(w(i - 1))) + 1
                    bigrams(pair) = CInt(bigrams(pair)) + 1
                    tokens(w(i - 1)) = CInt(tokens(w(i - 1))) + 1
                    If i < w.Length - 1 Then words(w(i)) = True
                Next
            Next
        End Sub

        ''' <summary>
        ''' How often w2 follows w1.
        ''' </summary>
        Public Function getBigramCount(ByVal w1 As String, ByVal w2 As String) As Int32
            Return CInt(bigrams(w1 & " " & w2))
        End Function

        ''' <summary>
        ''' How many distinct words follow w.
        ''' </summary>
        Public Function getBigramType(ByVal w As String) As Int32
            Return CInt(types(w))
        End Function

        ''' <summary>
        ''' How many pairs begin with w.
        ''' </summary>
        Public Function getBigramToken(ByVal w As String) As Int32
            Return CInt(tokens(w))
        End Function

        ''' <summary>
        ''' How many distinct words the corpus has, &lt;BOS&gt; and &lt;EOS&gt; left out.
        ''' </summary>
        Public Function getVocabulary() As Int32
            Return words.Count
        End Function
    End Class

End Namespace
