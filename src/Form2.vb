Imports TALRITECSearchEngine

''' <summary>
''' Test form for the detector: every button reads rtxInput, runs it through the shared detector
''' and replaces or rebuilds the text of rtxEditDistance.
''' </summary>
Public Class Form2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' One detector, built for CHOUNNAT segmentation, serves all three buttons; it supplies
    ''' segmentation, CE generation through ceGen, and dictionaries through dicts.
    ''' </summary>
    Private detector As New ErrorWordDetector(SegmentationAlgorithm.CHOUNNAT)

    ''' <summary>
    ''' Each piece is added at the end of the cleared box by addPiece, in its own color.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim word As SegWord
        Dim ceWords As String
        Dim words As KhmerWord()
        Dim diction As KhDictionary = KhDictionary.CHOUNNAT_DICTIONARY
        Dim collSegWord As Collection

        collSegWord = detector.getBestSegmentations(rtxInput.Text, diction, SegmentationAlgorithm.CHOUNNAT)

        rtxEditDistance.Text = ""
        For Each word In collSegWord
            ' A word with state False is red with just a dash. A word with state True is grey with
            ' its tag, or black with its candidate list if it has no tag.
            If word.state Then

                ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
                ' string, so an empty tag counts as untagged.
                If word.tag = Nothing Then
                    ' With no ce the word gets an empty list, for example "w()-".
                    If (word.ce Is Nothing) Then
                        addPiece(Color.Black, word.Word + "()-")
                    Else
                        If diction = KhDictionary.CHOUNNAT_DICTIONARY Then
                            ' No lookup is made here, so the candidate list is empty.
                            words = New KhmerWord() {}
                        Else
                            ' Looks up the dictionary words that match this word's ce form.
                            words = detector.dicts.khDictionary.getWordsFromChAndRoyal(word.ce)
                        End If

                        ceWords = word.Word + "("
                        ' Every candidate is followed by a comma, so two candidates a and b give
                        ' "w(a,b,)-".
                        For i As Integer = 0 To words.Length - 1
                            ceWords = ceWords & words(i).word & ","
                        Next i
                        addPiece(Color.Black, ceWords & ")-")
                    End If
                Else
                    addPiece(Color.Gray, word.Word + "( " + word.tag + " )-")

                End If
            Else
                addPiece(Color.Red, word.Word + "-")
            End If
        Next


    End Sub

    ''' <summary>
    ''' The piece is colored once it is in place: Mono's RichTextBox drops a color set on an empty
    ''' selection, so setting SelectionColor before SelectedText left every piece black.
    ''' </summary>
    Private Sub addPiece(ByVal color As Color, ByVal text As String)
        Dim start As Integer = rtxEditDistance.TextLength
        rtxEditDistance.SelectedText = text
        rtxEditDistance.Select(start, text.Length)
        rtxEditDistance.SelectionColor = color
        rtxEditDistance.Select(rtxEditDistance.TextLength, 0)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Replaces the output with the CE form of the whole input.
        rtxEditDistance.Text = detector.ceGen.generateCE(rtxInput.Text)
    End Sub

    ''' <summary>
    ''' Each entry of the returned array is a Collection whose items are arrays of segment strings.
    ''' Each item is printed on its own line, for example {"ab","c"} gives "ab-c-".
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim arrComp As Collection() = detector.getSegments(rtxInput.Text, KhDictionary.MIX_DICTIONARY)
        Dim strSeg As String
        For i As Integer = 0 To arrComp.Length - 1
            ' Visual Basic Collection indexes start at 1, so j runs from 1 to Count.
            For j As Integer = 1 To arrComp(i).Count

                ' The item is cast to Array only to read its Length. The element read on the next
                ' line is late-bound.
                For p As Integer = 0 To CType(arrComp(i)(j), Array).Length - 1
                    strSeg = strSeg & arrComp(i)(j)(p) & "-"
                Next
                strSeg += ControlChars.CrLf
            Next
        Next
        rtxEditDistance.Text = strSeg
    End Sub
End Class

''' <summary>
''' Typed list of State objects: each member forwards to CollectionBase's inner List and casts on
''' the way out.
''' </summary>
Public Class StateCollection
    Inherits CollectionBase

    Default Public Property Item(ByVal index As Integer) As State
        Get
            Return CType(List(index), State)
        End Get
        Set(ByVal Value As State)
            List(index) = Value
        End Set
    End Property
    Public Function Add(ByVal value As State) As Integer
        ' Returns the zero-based position of the added item.
        Return (List.Add(value))
    End Function
    Public Function IndexOf(ByVal value As State) As Integer
        Return (List.IndexOf(value))
    End Function
    Public Sub Insert(ByVal index As Integer, ByVal value As State)
        List.Insert(index, value)
    End Sub
    Public Sub Remove(ByVal value As State)
        List.Remove(value)
    End Sub
    Public Function Contains(ByVal value As State) As Boolean
        ' If value is not of type State, this will return false.
        Return (List.Contains(value))
    End Function
End Class

''' <summary>
''' One segmentation entry: an initial word, its CE key, an initial and final integer position, a
''' found flag and an optional tag.
''' </summary>
Public Class State
    Public Sub New(ByVal iniW As String, ByVal ce As String, ByVal ini As Integer, ByVal fi As Integer, ByVal found As Boolean)
        Me.iniW = iniW
        Me.ceKey = ce
        Me.ini = ini
        Me.fi = fi
        f = found

    End Sub
    ''' <summary>
    ''' Same as the first constructor but also sets tag, which the first one leaves as Nothing.
    ''' </summary>
    Public Sub New(ByVal iniW As String, ByVal ce As String, ByVal ini As Integer, ByVal fi As Integer, ByVal found As Boolean, ByVal tag As String)
        Me.iniW = iniW
        Me.ceKey = ce
        Me.ini = ini
        Me.fi = fi
        f = found
        Me.tag = tag

    End Sub

    Public Property iniWord() As String
        Get
            Return iniW

        End Get
        Set(ByVal Value As String)
            iniW = Value
        End Set
    End Property
    Public Property ce() As String
        Get
            Return ceKey

        End Get
        Set(ByVal Value As String)
            ceKey = Value
        End Set
    End Property
    Public Property initial() As Integer
        Get
            Return ini

        End Get
        Set(ByVal Value As Integer)
            ini = Value
        End Set
    End Property
    Public Property final() As Integer
        Get
            Return fi

        End Get
        Set(ByVal Value As Integer)
            fi = Value
        End Set
    End Property
    Public Property found() As Boolean
        Get
            Return f

        End Get
        Set(ByVal Value As Boolean)
            f = Value
        End Set
    End Property
    Private iniW As String
    Private ceKey As String
    Private ini As Integer
    Private fi As Integer
    Private f As Boolean
    ''' <summary>
    ''' Unlike the other values, tag is a public field with no property.
    ''' </summary>
    Public tag As String


End Class
''' <summary>
''' One word of a best segmentation as Button5 reads it: state True marks a known word, ce is its
''' candidate form and tag is its label.
''' </summary>
Public Class SegWord
    Public Sub New(ByVal w As String, ByVal s As Boolean)
        Word = w
        state = s

    End Sub
    ''' <summary>
    ''' Overloads that omit ce or tag leave them Nothing, which Button5 treats as no candidates or
    ''' no tag.
    ''' </summary>
    Public Sub New(ByVal w As String, ByVal s As Boolean, ByVal ce As String)
        Word = w
        state = s
        Me.ce = ce

    End Sub
    Public Sub New(ByVal w As String, ByVal s As Boolean, ByVal ce As String, ByVal tag As String)
        Word = w
        state = s
        Me.ce = ce
        Me.tag = tag

    End Sub

    Public Word As String
    Public state As Boolean
    Public ce As String
    Public tag As String

End Class
