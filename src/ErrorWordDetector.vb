Imports PLCKCCDetector
Imports PLCCEGenerator
Imports PLCSearchEngine

''' <summary>
''' Selects which word list judges validity in getBestSegmentations. Segmentation itself always runs
''' against MIX_DICTIONARY, and CHOUNNAT_DICTIONARY only adds a second pass that can mark words
''' invalid.
''' </summary>
Public Enum KhDictionary
    CHOUNNAT_DICTIONARY = 0
    MIX_DICTIONARY = 1
End Enum

''' <summary>
''' Splits a sentence into SegWord items by cutting it into Khmer and non-Khmer runs. Every
''' dictionary-backed segmentation of each Khmer run is built, and then one candidate is picked per
''' independent part, either by fewest words or by the bigram score.
''' </summary>
Public Class ErrorWordDetector
    ''' <summary>
    ''' Used both to break text into syllable buffers, through its kccGen, and to compute the key
    ''' passed to every dictionary lookup.
    ''' </summary>
    Public ceGen As CEGenerator
    ''' <summary>
    ''' Holds the word dictionaries, the place, organization and Roman lookups, and the bigram
    ''' corpus that the scoring methods query.
    ''' </summary>
    Public dicts As PLCSearchEngine.PLCSearchEngine

    ''' <summary>
    ''' Repeat mark, compared by code point because it is handled apart from ordinary Khmer
    ''' characters.
    ''' </summary>
    Private Const LEKTO As Int16 = &H17D7       ' ៗ 6103
    ''' <summary>
    ''' Longest span of syllables that getStates tries as one word; longer candidates are never
    ''' generated.
    ''' </summary>
    Private Const MAX_SYLLABLE As Byte = 11
    ''' <summary>
    ''' Sentence-end mark. It is kept out of Khmer runs so that it is emitted as its own SegWord.
    ''' </summary>
    Private Const KHAN As Int16 = 6100            ' ។ (&H17D4)
    Private DELIMITER() As Char = {" "c, ControlChars.Cr, ControlChars.Tab, "។"c}

    ''' <summary>
    ''' Any failure while building either helper is rethrown as a plain Exception carrying only the
    ''' message. Every method below uses the same pattern, so callers never see a specific exception
    ''' type.
    ''' </summary>
    Public Sub New(Optional ByVal algo As SegmentationAlgorithm = SegmentationAlgorithm.MAXIMUM_MATCHING)
        Try
            ceGen = New CEGenerator
            dicts = New PLCSearchEngine.PLCSearchEngine(algo)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the sentence once with index i, alternating between a Khmer run, an optional
    ''' sentence-end mark and a non-Khmer run until the end. The result keeps every space and mark
    ''' as its own item, in order.
    ''' </summary>
    Public Function getBestSegmentations(ByVal sentence As String, Optional ByVal khDict As KhDictionary = KhDictionary.MIX_DICTIONARY, Optional ByVal algo As SegmentationAlgorithm = SegmentationAlgorithm.MAXIMUM_MATCHING) As Collection
        Dim i As Int32, ceString As String = ""
        Try
            Dim bestSegs As Collection
            Dim totals As Collection = New Collection
            While i < sentence.Length
                ' Gathers consecutive Khmer characters and stops at the sentence-end mark, so that
                ' mark never enters a segmented run.
                While i < sentence.Length AndAlso ceGen.kccGen.chrRecognizer.isKhmerCharacter(sentence.Chars(i)) AndAlso AscW(sentence.Chars(i)) <> KHAN
                    ceString &= sentence.Chars(i)
                    i += 1
                End While

                ' The run is empty when the text starts with non-Khmer characters or when two
                ' marks follow each other; segmentation is then skipped.
                If ceString <> "" Then
                    If algo = SegmentationAlgorithm.BIGRAM_BASED Then
                        ' Candidates are always built from the mixed dictionary regardless of
                        ' khDict; the chosen dictionary only matters in the check that follows.
                        bestSegs = BigramMatching(getSegments(ceString, KhDictionary.MIX_DICTIONARY))
                    Else
                        bestSegs = MaximumMatchChounnatAndRoyal(getSegments(ceString, KhDictionary.MIX_DICTIONARY))
                    End If
                    Dim sword As SegWord
                    ' Second pass for the stricter list. A word keeps the key that
                    ' MaximumMatchChounnatAndRoyal stored for a misspelling; otherwise the key is
                    ' regenerated from its text. Only False is ever written, so words already
                    ' invalid stay invalid.
                    If khDict = KhDictionary.CHOUNNAT_DICTIONARY Then
                        For Each sword In bestSegs
                            If sword.ce <> vbNullString Then
                                If dicts.khDictionary.existWordInChounnat(sword.ce, sword.Word) = False Then
                                    sword.state = False
                                End If
                            Else
                                If sword.Word <> vbNullString AndAlso sword.Word <> "" Then
                                    If dicts.khDictionary.existWordInChounnat(ceGen.generateCE(sword.Word), sword.Word) = False Then
                                        sword.state = False
                                    End If
                                End If
                            End If
                            totals.Add(sword)
                        Next
                    Else
                        For Each sword In bestSegs
                            totals.Add(sword)
                        Next
                    End If

                End If
                ' Emitted separately, always marked valid, and then skipped so the non-Khmer loop
                ' starts after it.
                If i < sentence.Length AndAlso AscW(sentence.Chars(i)) = KHAN Then
                    totals.Add(New SegWord("។", True))
                    i += 1
                End If

                ceString = ""
                ' In a non-Khmer run, whitespace and repeat marks become their own items, and
                ' everything else collects into ceString as one token.
                While i < sentence.Length AndAlso ceGen.kccGen.chrRecognizer.isKhmerCharacter(sentence.Chars(i)) = False
                    ' Pending text is flushed before the whitespace item so that order is kept;
                    ' for example, "ab cd" yields "ab", " ", "cd".
                    If sentence.Chars(i) = " " OrElse sentence.Chars(i) = vbTab OrElse sentence.Chars(i) = vbCr OrElse sentence.Chars(i) = vbLf Then
                        If ceString <> "" Then
                            totals.Add(New SegWord(ceString, True))
                        End If
                        totals.Add(New SegWord(sentence.Chars(i), True))
                        ceString = ""
                    ElseIf AscW(sentence.Chars(i)) = LEKTO Then
                        If ceString <> "" Then
                            totals.Add(New SegWord(ceString, True))
                            totals.Add(New SegWord(sentence.Chars(i), True))
                            ceString = ""
                        Else
                            ' With nothing before it, the mark stands alone.
                            If totals.Count = 0 Then
                                totals.Add(New SegWord(sentence.Chars(i), True))
                            Else
                                ' totals is 1-based, so totals(totals.Count) is the last item.
                                ' When that item begins and ends with a Khmer character, the mark
                                ' is glued onto it, e.g. "ផ្សេង" becomes "ផ្សេងៗ". Otherwise, such
                                ' as after a space, the mark becomes its own item.
                                If CType(totals(totals.Count), SegWord).Word <> vbNullString AndAlso CType(totals.Item(totals.Count), SegWord).Word <> "" AndAlso ceGen.kccGen.chrRecognizer.isKhmerCharacter(CType(totals(totals.Count), SegWord).Word.Chars(0)) = True AndAlso ceGen.kccGen.chrRecognizer.isKhmerCharacter(CType(totals(totals.Count), SegWord).Word.Chars(CType(totals.Item(totals.Count), SegWord).Word.Length - 1)) = True Then
                                    CType(totals.Item(totals.Count), SegWord).Word &= "ៗ"
                                Else
                                    totals.Add(New SegWord(sentence.Chars(i), True))
                                End If
                            End If
                        End If
                    Else
                        ceString &= sentence.Chars(i)
                    End If
                    i += 1
                End While
                ' Flushes the text left at the end of the run or of the sentence.
                If ceString <> "" Then
                    totals.Add(New SegWord(ceString, True))
                    ceString = ""
                End If
            End While
            Return totals
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' For each independent part, picks the candidate with the fewest words. Ties go to the lower
    ''' calculateDistanceChAndRoyal score, and on an equal score the later candidate wins, because
    ''' equal lengths always pass the &lt;= test. Each chosen word is then tagged as valid,
    ''' misspelled or a recognised name.
    ''' </summary>
    Protected Function MaximumMatchChounnatAndRoyal(ByVal segments() As Collection) As Collection
        Dim i As Int32, CE As String, j As Int32, UL As Int32
        Dim totals As Collection = New Collection
        Dim WordSegment As Int32
        Try
            For i = 0 To segments.Length - 1
                ' Word counts start from a ceiling of 100, so the first candidate with fewer than
                ' 100 words becomes the current best. Example: candidates of 2, 3 and 2 words keep
                ' candidate 1, skip candidate 2 and send candidate 3 into the distance comparison.
                UL = 100
                For j = 1 To segments(i).Count
                    If UL > segments(i)(j).Length Then
                        UL = segments(i)(j).Length
                        WordSegment = j
                    ElseIf UL = segments(i)(j).Length Then
                        If WordSegment = 0 Then
                            WordSegment = j
                        Else
                            Dim d1 As Int32 = calculateDistanceChAndRoyal(segments(i)(j)), d2 As Int32 = calculateDistanceChAndRoyal(segments(i)(WordSegment))

                            If d1 < d2 Then
                                WordSegment = j
                            ElseIf d1 = d2 Then
                                If segments(i)(j).Length <= segments(i)(WordSegment).Length Then
                                    WordSegment = j
                                End If
                            End If
                        End If

                    End If

                Next
                ' Falls back to the last candidate when the loop above never set WordSegment.
                If WordSegment = 0 Then
                    WordSegment = segments(i).Count
                End If
                Dim arrWords() As String = segments(i)(WordSegment)
                For j = 0 To arrWords.Length - 1
                    CE = ceGen.generateCE(arrWords(j))
                    ' A key match with a different spelling marks a likely misspelling. The key is
                    ' stored on the SegWord only when the dictionary returns words for it, which
                    ' lets the stricter check in getBestSegmentations reuse that key.
                    If CE <> vbNullString AndAlso dicts.khDictionary.existCEInChAndRoyal(CE) Then
                        If dicts.khDictionary.existWordInChAndRoyal(CE, arrWords(j)) Then
                            totals.Add(New SegWord(arrWords(j), True))
                        Else
                            If dicts.khDictionary.getWordsFromChAndRoyal(CE) Is Nothing Then
                                totals.Add(New SegWord(arrWords(j), False))
                            Else
                                totals.Add(New SegWord(arrWords(j), False, CE))
                            End If
                        End If
                    Else

                        ' Exist word places
                        If dicts.existPlace(arrWords(j)) Then
                            ' Words whose key is unknown fall back to the name lists in the order
                            ' place, Roman, organization. The first hit tags the word and marks it
                            ' valid, and a miss in all three leaves it invalid.
                            totals.Add(New SegWord(arrWords(j), True, Nothing, "Place"))
                            ' Exist Romans
                        ElseIf dicts.existRomans(arrWords(j)) Then
                            totals.Add(New SegWord(arrWords(j), True, Nothing, "Roman"))
                            ' Exist word Organizations
                        ElseIf dicts.existOrganization(arrWords(j)) Then
                            totals.Add(New SegWord(arrWords(j), True, Nothing, "Organization"))
                        Else
                            totals.Add(New SegWord(arrWords(j), False))
                        End If
                    End If
                Next
            Next
            Return totals
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Scores a candidate (lower is better) as the absolute length difference of each neighbouring
    ''' pair of words, plus 10 for every word that existWordInChAndRoyal rejects. Example:
    ''' ["ab","cde"] with both words known scores |3−2| = 1; if "ab" is unknown it scores 11.
    ''' </summary>
    Protected Function calculateDistanceChAndRoyal(ByVal sentence() As String) As Int32
        Dim CE As String, i As Int32, s As Int32
        Try
            s = 0
            For i = 1 To sentence.Length - 1
                CE = ceGen.generateCE(sentence(i - 1))
                s += Math.Abs(sentence(i).Length - sentence(i - 1).Length)
                If Not dicts.khDictionary.existWordInChAndRoyal(CE, sentence(i - 1)) Then
                    s += 10
                End If
            Next
            ' After the loop, i equals the array length, so this checks the last word, which the
            ' loop body never tests. For a one-word array the loop is skipped and i stays 1.
            CE = ceGen.generateCE(sentence(i - 1))
            If Not dicts.khDictionary.existWordInChAndRoyal(CE, sentence(i - 1)) Then
                s += 10
            End If
            Return s
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Picks one candidate per part with getBestSegments and appends its words as SegWord objects
    ''' marked valid, so that the CHOUNNAT pass judges them as it does after maximum matching.
    ''' </summary>
    Public Function BigramMatching(ByVal segments() As Collection) As Collection
        Dim maxs() As String
        Dim i As Int32, j As Int32
        Try
            Dim totals As Collection = New Collection
            For i = 0 To segments.Length - 1
                maxs = getBestSegments(segments(i))

                For j = 0 To maxs.Length - 1
                    totals.Add(New SegWord(maxs(j), True))
                Next
            Next
            Return totals
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the candidate with the lowest wittenBellLogProbability score. MIN starts at 30000,
    ''' so only a score below that can win; if none does, j keeps its initial 1 and the first
    ''' candidate is returned.
    ''' </summary>
    Public Function getBestSegments(ByVal seg As Collection) As String()
        Dim i As Int32, j As Int32 = 1, MIN As Double = 30000, s As Double
        Try
            For i = 1 To seg.Count
                s = wittenBellLogProbability(seg.Item(i))
                If MIN > s Then
                    MIN = s
                    j = i
                End If
            Next
            Return seg.Item(j)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the two candidates with the lowest wittenBellLogProbability scores, best first, or
    ''' the only candidate of a part that has one.
    ''' </summary>
    Public Function getTheMaxTwoSegments(ByVal seg As Collection) As String()()
        Dim i As Int32, j As Int32, MIN As Double = 30000, s As Double
        Dim j2 As Int32, MIN2 As Double = 30000
        Try
            For i = 1 To seg.Count
                s = wittenBellLogProbability(seg.Item(i))
                If MIN > s Then
                    MIN2 = MIN
                    j2 = j
                    MIN = s
                    j = i
                ElseIf MIN2 > s Then
                    MIN2 = s
                    j2 = i
                End If
            Next
            If j2 = 0 Then
                Return New String()() {seg.Item(j)}
            End If
            Return New String()() {seg.Item(j), seg.Item(j2)}
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sums |log2(ipb / N)| over positions 0 to the word count, and getBestSegments prefers smaller
    ''' sums. Position 0 scores the pair (&lt;BOS&gt;, first word) with &lt;BOS&gt; as history. The
    ''' position after the last word scores (last word, &lt;EOS&gt;) with the last word as history.
    ''' Every other position scores the preceding word followed by the current one.
    ''' </summary>
    Public Function wittenBellLogProbability(ByVal ArrWords() As String) As Double
        Dim bigramCount As Integer, i As Int16, T As Integer, preWord As String
        Dim N As Integer, Z As Integer, ipb As Double = 0.0#, sum As Double = 0.0#
        Try
            For i = 0 To ArrWords.Length
                If i = 0 Then
                    bigramCount = dicts.plcCorpus.getBigramCount("<BOS>", ArrWords(i))
                    preWord = "<BOS>"
                ElseIf i = ArrWords.Length Then
                    bigramCount = dicts.plcCorpus.getBigramCount(ArrWords(i - 1), "<EOS>")
                    preWord = ArrWords(i - 1)
                Else
                    bigramCount = dicts.plcCorpus.getBigramCount(ArrWords(i - 1), ArrWords(i))
                    preWord = ArrWords(i - 1)

                End If
                ' T counts the distinct followers of the history, N its tokens, and Z is |V² − T|.
                ' Both helpers floor T and N at 1, so N + T and ipb / N never divide by zero.
                T = getValueT(preWord)
                N = getValueN(preWord)
                Z = getValueZ(preWord, T)
                ' An unseen pair gets T/Z scaled by N/(N+T), and a seen pair gets count·N/(N+T).
                ' Example with N = 9 and T = 1: a count of 3 gives 2.7, then 2.7/9 = 0.3, and
                ' |log2 0.3| ≈ 1.74. With V = 10, an unseen pair gives (1/99)·0.9 ≈ 0.0091,
                ' divided by 9 ≈ 0.00101, costing about 9.95.
                If bigramCount = 0 Then
                    ipb = (T / Z) * (N / (N + T))
                ElseIf bigramCount > 0 Then
                    ipb = bigramCount * (N / (N + T))
                End If
                sum += Math.Abs(Math.Log(ipb / N, 2.0#))
            Next

            Return sum
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same per-position estimates as wittenBellLogProbability, but multiplies them
    ''' without dividing by N, so the result is a raw product.
    ''' </summary>
    Public Function wittenBellProbability(ByVal ArrWords() As String) As Double
        Dim bigramCount As Integer, i As Int16, T As Integer, preWord As String
        Dim N As Integer, Z As Integer, ipb As Double = 0.0#, num As Double = 1.0#
        Try
            For i = 0 To ArrWords.Length
                If i = 0 Then
                    bigramCount = dicts.plcCorpus.getBigramCount("<BOS>", ArrWords(i))
                    preWord = "<BOS>"
                ElseIf i = ArrWords.Length Then
                    bigramCount = dicts.plcCorpus.getBigramCount(ArrWords(i - 1), "<EOS>")
                    preWord = ArrWords(i - 1)
                Else
                    bigramCount = dicts.plcCorpus.getBigramCount(ArrWords(i - 1), ArrWords(i))
                    preWord = ArrWords(i - 1)
                End If
                T = getValueT(preWord)
                N = getValueN(preWord)
                Z = getValueZ(preWord, T)
                If bigramCount = 0 Then
                    ipb = (T / Z) * (N / (N + T))
                ElseIf bigramCount > 0 Then
                    ipb = bigramCount * (N / (N + T))
                End If
                num *= ipb
            Next
            Return num
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Distinct words seen after Wn_1 in the corpus; a zero or negative count is raised to 1.
    ''' </summary>
    Private Function getValueT(ByVal Wn_1 As String) As Int32
        Try
            Dim t As Integer = dicts.plcCorpus.getBigramType(Wn_1)
            If t > 0 Then
                Return t
            End If
            Return 1
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Token count for Wn_1 as history, raised to 1 when the corpus has none so that callers can
    ''' divide by it.
    ''' </summary>
    Private Function getValueN(ByVal Wn_1 As String) As Int32

        Try
            Dim tokenvalue As Integer = dicts.plcCorpus.getBigramToken(Wn_1)
            If tokenvalue > 0 Then
                Return tokenvalue
            End If
            Return 1
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Computes the absolute value of the squared vocabulary size minus T; for example, V = 10 and
    ''' T = 1 give 99.
    ''' </summary>
    Private Function getValueZ(ByVal Wn_1 As String, ByVal T As Int32) As Int32
        Try
            Dim V As Integer = dicts.plcCorpus.getVocabulary
            Return Math.Abs(Math.Pow(V, 2.0#) - T)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns a Khmer run into syllable buffers and finds every dictionary-backed word starting at
    ''' each syllable. It then cuts the run at points no candidate word spans and enumerates the
    ''' segmentations of each part separately, so choices in unrelated stretches are never
    ''' multiplied together.
    ''' </summary>
    Public Function getSegments(ByVal phrase As String, ByVal khDict As KhDictionary) As Collection()

        Try
            Dim i As Int32, ini As Int32
            Dim iniPos As ArrayList, RS() As Collection, states() As StateCollection, khScripts As Collection
            khScripts = ceGen.kccGen.convertToKCCBufferArrays(phrase)
            states = getStates(khScripts, khDict)
            iniPos = getDelimiterPos(states)
            ReDim RS(iniPos.Count - 1)
            For i = 0 To iniPos.Count - 1
                RS(i) = New Collection
                ' On the first pass, ini is 0 (the Int32 default); afterwards it is the previous
                ' break. Because State positions are 1-based, that break is also the 0-based index
                ' of the next part's first syllable.
                getPartSegments(states, RS(i), ini, "", iniPos(i))
                ini = iniPos(i)
            Next
            states = Nothing
            iniPos = Nothing
            khScripts = Nothing
            Return RS
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Enumerates depth-first: words on a path are joined with "-" and split back into an array
    ''' once a word reaches or passes count. A state's final value (its 1-based last syllable) is
    ''' also the 0-based index of the next start, so recursion continues at states(final). Every
    ''' path is listed, so the result grows with the number of ways a part can be split.
    ''' </summary>
    Private Sub getPartSegments(ByVal states() As StateCollection, ByRef result As Collection, ByVal ind As Int32, ByVal str As String, ByVal count As Int32)
        Dim i As Int32
        Try
            For i = 0 To states(ind).Count - 1
                If states(ind)(i).final >= count Then
                    result.Add((str & states(ind)(i).iniWord).Split("-"c))
                Else
                    getPartSegments(states, result, states(ind)(i).final, str & states(ind)(i).iniWord & "-", count)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Concatenates the reformed syllables from ini to final inclusive, clamping ini at 0 and final
    ''' at the last index. iniString starts as Nothing, which &amp; treats as empty.
    ''' </summary>
    Private Function getIniString(ByRef iniwords As String(), ByVal ini As Int32, ByVal final As Int32) As String
        Dim iniString As String, i As Int32
        Try
            If ini < 0 Then
                ini = 0
            End If

            If final >= iniwords.Length Then
                final = iniwords.Length - 1
            End If
            For i = ini To final
                iniString &= iniwords(i)
            Next
            Return iniString
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the caller-sized array with the reformed text of each syllable, shifting the 1-based
    ''' Collection index to a 0-based array index.
    ''' </summary>
    Private Sub InitializeIniStrings(ByRef khScripts As Collection, ByRef iniWords As String())
        Dim i As Int32
        Try
            For i = 1 To khScripts.Count
                iniWords(i - 1) = ceGen.kccGen.reformKCC(khScripts(i))
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ' This method will extracts all posible of lowest final position 
    Private Function getDelimiterPos(ByRef states() As StateCollection) As ArrayList
        ' The sweep keeps count as the furthest end reached by any word starting at or before it.
        ' A start beyond count means no word bridges the gap, so count is recorded as a break.
        ' Example: four syllables with words 1–1, 1–2, 2–2, 3–4 and 4–4 give breaks [2, 4]. This
        ' relies on states(0) holding at least one state, which getStates guarantees for any
        ' non-empty phrase; an empty phrase has no states and no breaks.
        Dim i As Int32, j As Int32, RS As ArrayList = New ArrayList, count As Int32 = 0
        Try
            If states.Length = 0 Then
                Return RS
            End If


            count = states(0)(0).final
            For i = 0 To states.Length - 1
                If Not states(i) Is Nothing Then
                    For j = 0 To states(i).Count - 1
                        If count >= states(i)(j).initial Then
                            If count < states(i)(j).final Then
                                count = states(i)(j).final
                            End If
                        Else
                            RS.Add(count)
                            count = states(i)(j).final
                        End If
                    Next
                End If
            Next
            RS.Add(count)
            Return RS
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' For every start syllable, tries spans of 1 up to MAX_SYLLABLE syllables. A span is kept when
    ''' its key exists in the chosen dictionary, or when its text is a known organization, place or
    ''' Roman entry. Key-only matches accept any spelling sharing the key, which lets misspellings
    ''' be segmented and flagged later.
    ''' </summary>
    Private Function getStates(ByRef khScripts As Collection, ByVal khDict As KhDictionary) As StateCollection()
        Dim iniWords As String(), end_pos As Int32, ini_pos As Int32, iniword As String, ce As String, final_pos As Int32
        Dim RSStates As StateCollection(), states As StateCollection, arrKhScripts As Collection, newKhScripts As Collection
        Try
            ' Create array of available initial words
            ReDim iniWords(khScripts.Count - 1)
            InitializeIniStrings(khScripts, iniWords)
            ReDim RSStates(khScripts.Count - 1)
            For ini_pos = 1 To khScripts.Count
                states = New StateCollection
                arrKhScripts = New Collection

                ' Considering position of Delimiter
                If ini_pos + MAX_SYLLABLE - 1 > khScripts.Count Then
                    end_pos = khScripts.Count
                Else
                    end_pos = ini_pos + MAX_SYLLABLE - 1
                End If
                For final_pos = ini_pos To end_pos
                    arrKhScripts.Add(khScripts(final_pos))
                    ' arrKhScripts grows by one syllable per step, so the key covers the whole
                    ' span from ini_pos to final_pos.
                    ce = ceGen.generateCE(arrKhScripts)
                    iniword = getIniString(iniWords, ini_pos - 1, final_pos - 1)
                    If khDict = KhDictionary.CHOUNNAT_DICTIONARY Then
                        If dicts.khDictionary.existCEInChounnat(ce) Then
                            states.Add(New State(iniword, ce, ini_pos, final_pos, True))
                        Else
                            If dicts.existOrganization(iniword) Then
                                states.Add(New State(iniword, ce, ini_pos, final_pos, True, "Organization"))
                            ElseIf dicts.existPlace(iniword) Then
                                states.Add(New State(iniword, ce, ini_pos, final_pos, True, "Place"))
                            ElseIf dicts.existRomans(iniword) Then
                                states.Add(New State(iniword, ce, ini_pos, final_pos, True, "ROMAN"))
                            End If
                        End If
                    Else
                        If dicts.khDictionary.existCEInChAndRoyal(ce) Then
                            states.Add(New State(iniword, ce, ini_pos, final_pos, True))
                        Else
                            If dicts.existOrganization(iniword) Then
                                states.Add(New State(iniword, ce, ini_pos, final_pos, True, "Organization"))
                            ElseIf dicts.existPlace(iniword) Then
                                states.Add(New State(iniword, ce, ini_pos, final_pos, True, "Place"))
                            ElseIf dicts.existRomans(iniword) Then
                                states.Add(New State(iniword, ce, ini_pos, final_pos, True, "ROMAN"))
                            End If

                        End If
                    End If

                Next
                arrKhScripts = Nothing

                ' A position with no match gets a single-syllable state flagged False. As a
                ' result, every index in RSStates is filled and getPartSegments can always advance
                ' by at least one syllable.
                If states.Count <> 0 Then
                    RSStates(ini_pos - 1) = states
                Else
                    newKhScripts = New Collection

                    iniword = getIniString(iniWords, ini_pos - 1, ini_pos - 1)
                    newKhScripts.Add(khScripts(ini_pos))
                    ce = ceGen.generateCE(newKhScripts)

                    states.Add(New State(iniword, ce, ini_pos, ini_pos, False))
                    RSStates(ini_pos - 1) = states
                    newKhScripts = Nothing
                End If
            Next
            Return RSStates
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
