''' <summary>
''' Each button of the test window, run as a user runs it: the window shown, the input typed, the
''' button clicked and the output read.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' Each call makes a fresh Form2, shows it, types into rtxInput, clicks the named button and
    ''' returns the rtxEditDistance box for the test to read.
    ''' </summary>
    Private Function Click(ByVal button As String, ByVal input As String) As RichTextBox
        Dim f As New Form2
        f.Show()
        Assert.Equal("Testing Error word detection", f.Text)
        f.Controls("rtxInput").Text = input
        CType(f.Controls(button), Button).PerformClick()
        Return CType(f.Controls("rtxEditDistance"), RichTextBox)
    End Function

    Private Function ColorOf(ByVal box As RichTextBox, ByVal text As String) As Color
        ' The colour is read from the first character of the first ordinal match of the text.
        box.Select(box.Text.IndexOf(text, StringComparison.Ordinal), 1)
        Return box.SelectionColor
    End Function

    <Fact>
    Public Sub GenerateCEShowsTheKeyOfTheInput()
        Assert.Equal("ខ្ញទសលរន", Click("Button1", "ខ្ញុំទៅសាលារៀន").Text)
    End Sub

    <Fact>
    Public Sub DetectErrorMarksWordsAndKeepsOtherText()
        Dim box As RichTextBox = Click("Button5", "ខ្ញុំទៅសាលារាន។ គាត់មានសៀវភៅផ្សេងៗ កុំព្យូទ័រឃ abc")
        ' Each piece ends in "-". Dictionary words carry "()", while unknown pieces such as
        ' សាលារាន do not.
        Assert.Equal("ខ្ញុំ()-ទៅ()-សាលារាន-។()- ()-គាត់()-មាន()-សៀវភៅ()-ផ្សេងៗ()- ()-កុំព្យូទ័រ-ឃ- ()-abc()-", box.Text)
        Assert.Equal(Color.Black, ColorOf(box, "ទៅ()-"))
        Assert.Equal(Color.Red, ColorOf(box, "សាលារាន-"))
        ' Empty input leaves the box empty.
        Assert.Equal("", Click("Button5", "").Text)
    End Sub

    <Fact>
    Public Sub PossibleSegmentationListsEachSplitOnItsOwnLine()
        Dim lines As String() = Click("Button2", "ខ្ញុំធ្វើការងារ").Text.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        ' Splitting on CR and LF and dropping empty entries accepts either line ending. ខ្ញុំ
        ' comes alone, then the three splits of the rest.
        Assert.Equal(New String() {"ខ្ញុំ-", "ធ្វើ-ការ-ងារ-", "ធ្វើ-ការងារ-", "ធ្វើការ-ងារ-"}, lines)
        Assert.Equal("", Click("Button2", "").Text)
    End Sub
End Class
