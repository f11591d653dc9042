Imports PLCKCCDetector

Namespace Global.PLCCEGenerator

    ''' <summary>
    ''' Builds the consonant key (CE) that every dictionary lookup uses: vowels and signs are
    ''' dropped, so a word written with a wrong vowel or sign keeps the key of the right word.
    ''' </summary>
    Public Class CEGenerator
        Public kccGen As New KCCGenerator

        Public Function generateCE(ByVal text As String) As String
            Return generateCE(kccGen.convertToKCCBufferArrays(text))
        End Function

        ''' <summary>
        ''' A cluster that starts with a consonant or an independent vowel gives its base and each
        ''' COENG with its consonant: "សាលារៀន" gives "សលរន", "ខ្ញុំ" gives "ខ្ញ". Any other
        ''' cluster is kept as it is.
        ''' </summary>
        Public Function generateCE(ByVal clusters As Collection) As String
            Dim ce As String = "", i As Int32
            For Each cluster As Char() In clusters
                If KCCGenerator.isBase(cluster(0)) Then
                    ce &= cluster(0)
                    For i = 1 To cluster.Length - 2
                        If AscW(cluster(i)) = KCCGenerator.COENG AndAlso KCCGenerator.isConsonant(cluster(i + 1)) Then
                            ce &= cluster(i) & cluster(i + 1)
                        End If
                    Next
                Else
                    ce &= New String(cluster)
                End If
            Next
            Return ce
        End Function
    End Class

End Namespace
