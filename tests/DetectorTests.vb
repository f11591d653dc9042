' Checks clustering, CE keys, character recognition, dictionary lookups, corpus counts,
' segmentation and Witten-Bell scoring against the word lists and corpus that ship with the
' program. Every test goes through an ErrorWordDetector, whose dicts field holds the loaded
' dictionary and corpus. Words flattens a segmentation into one string, so a whole result can be
' compared at once. The expected counts and scores come from the shipped files, so editing those
' files changes these numbers.
Imports PLCKCCDetector
Imports PLCCEGenerator

''' <summary>
''' The rules that the buttons rest on, through the classes as ErrorWordDetector joins them, on the
''' word lists and the corpus that ship with the program.
''' </summary>
Public Class DetectorTests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so each test loads the list files and the
    ''' corpus again.
    ''' </summary>
    Private ReadOnly detector As New ErrorWordDetector()

    Private Function Words(ByVal segs As Collection) As String
        Dim s As String = ""
        For Each w As SegWord In segs
            ' Each word gives its text, then "+" when state is True or "!" when it is not, then
            ' its tag or nothing, then "|", as in "ភ្នំពេញ+Place|".
            s &= w.Word & If(w.state, "+", "!") & If(w.tag, "") & "|"
        Next
        Return s
    End Function

    <Fact>
    Public Sub ClustersJoinBackAndKeysDropVowelsAndSigns()
        Dim kcc As New KCCGenerator
        Dim clusters As Collection = kcc.convertToKCCBufferArrays("សាលារៀន")
        ' reformKCC turns each buffer back into a string, so joining the clusters must give the
        ' input.
        Assert.Equal(New String() {"សា", "លា", "រៀ", "ន"}, (From c As Char() In clusters Select kcc.reformKCC(c)).ToArray())
        ' The COENG, the consonant after it and the following vowel and signs all stay in one
        ' cluster.
        Assert.Equal(1, kcc.convertToKCCBufferArrays("ខ្ញុំ").Count)
        Dim ce As New CEGenerator
        Assert.Equal("សលរន", ce.generateCE("សាលារៀន"))
        ' A wrong vowel keeps the key of the right word.
        Assert.Equal("សលរន", ce.generateCE("សាលារាន"))
        Assert.Equal("ខ្ញ", ce.generateCE("ខ្ញុំ"))
        ' Non-Khmer characters pass through unchanged, so the key equals the input.
        Assert.Equal("ab ក", ce.generateCE("ab ក"))
    End Sub

    <Fact>
    Public Sub KhanIsKhmerAndTheRepeatMarkIsNot()
        Dim r As New KhmerCharacterRecognizer
        Assert.True(r.isKhmerCharacter("។"c))
        Assert.False(r.isKhmerCharacter("ៗ"c))
        Assert.False(r.isKhmerCharacter("a"c))
    End Sub

    <Fact>
    Public Sub DictionaryFindsWordsByKeyInChounnatAndInBothLists()
        Dim d As KhmerDictionary = detector.dicts.khDictionary
        Assert.True(d.existWordInChounnat("សលរន", "សាលារៀន"))
        ' The key is present, but this spelling is not filed under it.
        Assert.False(d.existWordInChounnat("សលរន", "សាលារាន"))
        Assert.False(d.existCEInChounnat("កព្យទរ"))
        ' This key is only in the Royal list.
        Assert.True(d.existCEInChAndRoyal("កព្យទរ"))
        Assert.True(d.existWordInChAndRoyal("កព្យទរ", "កុំព្យូទ័រ"))
        Assert.Equal("ការ", d.getWordsFromChAndRoyal("ករ").Single().word)
        ' Nothing, not an empty array, when no word has the key.
        Assert.Null(d.getWordsFromChAndRoyal("ឃឃ"))
    End Sub

    <Fact>
    Public Sub NamesAreTaggedAndTheChounnatPassRejectsRoyalOnlyWords()
        ' Spaces come back as words of their own, marked "+" with no tag.
        Assert.Equal("ភ្នំពេញ+Place| +|ហ្វេសប៊ុក+Roman| +|អាស៊ាន+Organization| +|កុំព្យូទ័រ+|", Words(detector.getBestSegmentations("ភ្នំពេញ ហ្វេសប៊ុក អាស៊ាន កុំព្យូទ័រ", KhDictionary.MIX_DICTIONARY)))
        ' When only Chounnat is searched, a word found only in the Royal list is marked "!".
        Assert.Equal("ខ្ញុំ+|កុំព្យូទ័រ!|", Words(detector.getBestSegmentations("ខ្ញុំកុំព្យូទ័រ", KhDictionary.CHOUNNAT_DICTIONARY)))
    End Sub

    <Fact>
    Public Sub BigramSegmentationPicksTheSplitTheCorpusSupports()
        Assert.Equal("ខ្ញុំ+|ធ្វើ+|ការងារ+|កុំព្យូទ័រ+|", Words(detector.getBestSegmentations("ខ្ញុំធ្វើការងារកុំព្យូទ័រ", KhDictionary.MIX_DICTIONARY, SegmentationAlgorithm.BIGRAM_BASED)))
        Assert.Equal("ខ្ញុំ+|ធ្វើ+|ការងារ+|កុំព្យូទ័រ!|", Words(detector.getBestSegmentations("ខ្ញុំធ្វើការងារកុំព្យូទ័រ", KhDictionary.CHOUNNAT_DICTIONARY, SegmentationAlgorithm.BIGRAM_BASED)))
    End Sub

    <Fact>
    Public Sub TheMaxTwoSegmentsComeBestFirstOrAlone()
        ' The candidates come as ធ្វើ-ការ-ងារ, ធ្វើ-ការងារ, ធ្វើការ-ងារ: the second scores best.
        Dim two As String()() = detector.getTheMaxTwoSegments(detector.getSegments("ធ្វើការងារ", KhDictionary.MIX_DICTIONARY)(0))
        Assert.Equal(New String()() {New String() {"ធ្វើ", "ការងារ"}, New String() {"ធ្វើការ", "ងារ"}}, two)
        ' A part with one candidate returns that candidate alone.
        Assert.Equal(New String()() {New String() {"ខ្ញុំ"}}, detector.getTheMaxTwoSegments(detector.getSegments("ខ្ញុំ", KhDictionary.MIX_DICTIONARY)(0)))
    End Sub

    <Fact>
    Public Sub WittenBellScoresEveryPairFromBOSToEOS()
        ' (<BOS>, ខ្ញុំ) is seen 3 times, <BOS> has T = 3 followers in N = 5 pairs: 3·5/8 = 1.875.
        ' (ខ្ញុំ, ទៅ) is seen once, ខ្ញុំ has T = N = 3: 1·3/6 = 0.5, over N it is 1/6.
        ' (ទៅ, <EOS>) is unseen, ទៅ has T = N = 1 and V = 16: (1/(16² − 1))·(1/2) = 1/510.
        Dim words As String() = {"ខ្ញុំ", "ទៅ"}
        ' The log score adds −log2 of 0.375, 1/6 and 1/510. Abs is taken of the first term because
        ' log2 0.375 is negative. The comparison allows 9 decimal places.
        Assert.Equal(Math.Abs(Math.Log(1.875 / 5, 2)) + Math.Log(6, 2) + Math.Log(510, 2), detector.wittenBellLogProbability(words), 9)
        ' The product uses 1.875 and 0.5 without dividing them by N, then multiplies by 1/510.
        Assert.Equal(1.875 * 0.5 / 510, detector.wittenBellProbability(words), 12)
    End Sub

    <Fact>
    Public Sub CorpusCountsPairsFollowersAndWords()
        Dim c As BigramCorpus = detector.dicts.plcCorpus
        Assert.Equal(3, c.getBigramCount("<BOS>", "ខ្ញុំ"))
        Assert.Equal(1, c.getBigramCount("ការងារ", "<EOS>"))
        ' An unseen pair gives Nothing from the Hashtable, and CInt turns that into 0.
        Assert.Equal(0, c.getBigramCount("ទៅ", "<EOS>"))
        Assert.Equal(3, c.getBigramType("<BOS>"))
        ' Each corpus line starts exactly one pair with <BOS>, so the corpus has 5 lines.
        Assert.Equal(5, c.getBigramToken("<BOS>"))
        Assert.Equal(3, c.getBigramToken("ខ្ញុំ"))
        ' The 16 words leave out <BOS> and <EOS>.
        Assert.Equal(16, c.getVocabulary())
    End Sub
End Class
