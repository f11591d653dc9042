Namespace Global.PLCSearchEngine

    ''' <summary>
    ''' How getBestSegmentations picks one candidate per part: fewest words, or the bigram score.
    ''' </summary>
    Public Enum SegmentationAlgorithm
        MAXIMUM_MATCHING
        BIGRAM_BASED
        CHOUNNAT
    End Enum

    ''' <summary>
    ''' One dictionary word, as getWordsFromChAndRoyal returns it.
    ''' </summary>
    Public Class KhmerWord
        Public word As String

        Public Sub New(ByVal word As String)
            Me.word = word
        End Sub
    End Class

    ''' <summary>
    ''' Loads the word lists, the name lists and the bigram corpus from the folder of the program.
    ''' Each file is plain UTF-8 text with one entry a line.
    ''' </summary>
    Public Class PLCSearchEngine
        Public khDictionary As KhmerDictionary
        Public plcCorpus As BigramCorpus
        Private places, organizations, romans As String()

        ''' <summary>
        ''' Every list is loaded whatever the algorithm.
        ''' </summary>
        Public Sub New(ByVal algo As SegmentationAlgorithm)
            khDictionary = New KhmerDictionary(readList("Chounnat.txt"), readList("Royal.txt"))
            plcCorpus = New BigramCorpus(readList("Corpus.txt"))
            places = readList("Places.txt")
            organizations = readList("Organizations.txt")
            romans = readList("Romans.txt")
        End Sub

        Public Function existPlace(ByVal word As String) As Boolean
            Return Array.IndexOf(places, word) >= 0
        End Function

        Public Function existOrganization(ByVal word As String) As Boolean
            Return Array.IndexOf(organizations, word) >= 0
        End Function

        ''' <summary>
        ''' Khmer spellings of words from languages written in Roman letters.
        ''' </summary>
        Public Function existRomans(ByVal word As String) As Boolean
            Return Array.IndexOf(romans, word) >= 0
        End Function

        ''' <summary>
        ''' The non-blank lines of a file beside the program, trimmed.
        ''' </summary>
        Private Function readList(ByVal fileName As String) As String()
            Dim lines As New ArrayList
            For Each line As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName))
                If line.Trim() <> "" Then lines.Add(line.Trim())
            Next
            Return CType(lines.ToArray(GetType(String)), String())
        End Function
    End Class

End Namespace
