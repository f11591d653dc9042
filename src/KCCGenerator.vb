Namespace Global.PLCKCCDetector

    ''' <summary>
    ''' Tells Khmer characters from the rest. The repeat mark ៗ counts as non-Khmer, so that
    ''' getBestSegmentations can glue it to the word before it.
    ''' </summary>
    Public Class KhmerCharacterRecognizer
        Public Function isKhmerCharacter(ByVal c As Char) As Boolean
            Return AscW(c) >= &H1780 AndAlso AscW(c) <= &H17DD AndAlso AscW(c) <> &H17D7
        End Function
    End Class

    ''' <summary>
    ''' Cuts text into Khmer character clusters (KCC), each returned as a Char() buffer. A cluster
    ''' is a consonant or an independent vowel with the COENG pairs, dependent vowels and signs that
    ''' follow it; every other character is a cluster of its own.
    ''' </summary>
    Public Class KCCGenerator
        Public chrRecognizer As New KhmerCharacterRecognizer
        Friend Const COENG As Int32 = &H17D2

        ''' <summary>
        ''' Consonants and independent vowels, the characters that can start a cluster.
        ''' </summary>
        Friend Shared Function isBase(ByVal c As Char) As Boolean
            Return AscW(c) >= &H1780 AndAlso AscW(c) <= &H17B3
        End Function

        Friend Shared Function isConsonant(ByVal c As Char) As Boolean
            Return AscW(c) >= &H1780 AndAlso AscW(c) <= &H17A2
        End Function

        ''' <summary>
        ''' Joined back in order, the buffers give the text exactly: "សាលារៀន" gives សា, លា, រៀ, ន.
        ''' </summary>
        Public Function convertToKCCBufferArrays(ByVal text As String) As Collection
            Dim clusters As New Collection, cluster As String = "", c As Int32
            For Each ch As Char In text
                c = AscW(ch)
                ' Vowels, signs and COENG (U+17B6 to U+17D3, U+17DD), and the consonant after a
                ' COENG, stay with a cluster that starts with a base character.
                If cluster <> "" AndAlso isBase(cluster.Chars(0)) AndAlso ((c >= &H17B6 AndAlso c <= &H17D3) OrElse c = &H17DD OrElse (AscW(cluster.Chars(cluster.Length - 1)) = COENG AndAlso isConsonant(ch))) Then
                    cluster &= ch
                Else
                    If cluster <> "" Then clusters.Add(cluster.ToCharArray())
                    cluster = ch
                End If
            Next
            If cluster <> "" Then clusters.Add(cluster.ToCharArray())
            Return clusters
        End Function

        Public Function reformKCC(ByVal cluster As Char()) As String
            Return New String(cluster)
        End Function
    End Class

End Namespace
