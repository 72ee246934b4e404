Imports FormB = ArabicFormB.ArabicFormB

''' <summary>
''' The C# library: contextual forms, lam-alef ligatures, diacritics and text it leaves alone.
''' </summary>
Public Class ArabicFormBTests
    Private Shared Function S(ParamArray codes() As Integer) As String
        Return String.Concat(codes.Select(Function(c) ChrW(c)))
    End Function

    <Fact>
    Public Sub LettersTakeIsolatedInitialMedialAndFinalForms()
        Assert.Equal(S(&HFE8F), FormB.Convert(S(&H628)))
        Assert.Equal(S(&HFE91, &HFE90), FormB.Convert(S(&H628, &H628)))
        Assert.Equal(S(&HFE91, &HFE92, &HFE90), FormB.Convert(S(&H628, &H628, &H628)))
        ' Dal never joins the following letter, so the beh after it starts a new word form.
        Assert.Equal(S(&HFEA9, &HFE8F), FormB.Convert(S(&H62F, &H628)))
        ' A letter with no medial form takes its final form when joined from before, whatever follows.
        Assert.Equal(S(&HFE91, &HFEAA, &HFE8F), FormB.Convert(S(&H628, &H62F, &H628)))
        Assert.Equal(S(&HFEE3, &HFEAE, &HFEA3, &HFE92, &HFE8E), FormB.Convert(S(&H645, &H631, &H62D, &H628, &H627)))
    End Sub

    <Fact>
    Public Sub LamAlefBecomesOneLigature()
        ' After a joining letter the ligature takes its final form, after a non-joining one its isolated form.
        Assert.Equal(S(&HFE91, &HFEFC), FormB.Convert(S(&H628, &H644, &H627)))
        Assert.Equal(S(&HFEA9, &HFEFB), FormB.Convert(S(&H62F, &H644, &H627)))
        Assert.Equal(S(&HFEF5), FormB.Convert(S(&H644, &H622)))
        ' A mark between lam and alef stays after the ligature.
        Assert.Equal(S(&HFEFB, &H64E), FormB.Convert(S(&H644, &H64E, &H627)))
    End Sub

    <Fact>
    Public Sub DiacriticsAreSkippedForJoiningAndKept()
        Assert.Equal(S(&HFE91, &H64E, &HFE90), FormB.Convert(S(&H628, &H64E, &H628)))
    End Sub

    <Fact>
    Public Sub OtherTextAndBlanksStayAsTheyAre()
        Assert.Equal("Plan A-1 (2)", FormB.Convert("Plan A-1 (2)"))
        Assert.Equal("   ", FormB.Convert("   "))
        Assert.Equal("", FormB.Convert(""))
        Assert.Null(FormB.Convert(Nothing))
        Assert.Equal("x " & S(&HFE8F) & " y", FormB.Convert("x " & S(&H628) & " y"))
    End Sub
End Class
