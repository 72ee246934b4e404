' Edits the list of custom paper sizes that PlotMan keeps as values under a "CustomPapers"
' registry key, where each value name is the paper name and its data is the paper's canonical
' name. The form loads the saved papers into a list with a localized "new paper" placeholder as
' the last item. Choosing an item copies it into the text boxes, and every edit is parsed into one
' working PaperGeometry. Saving rewrites the whole registry key from the list plus that working
' paper, then reloads the list. LocalizeInterface must run before the list is built, because the
' placeholder text comes from it.
Imports Brimeto.PlotMan.res
Imports Brimeto.Utils
Imports Microsoft.Win32
Imports System.Globalization
Imports System.Resources
Friend Class PlotManPaperInfo
    Private Shared _registryHelper As RegistryHelper = New RegistryHelper("PlotMan")

    ''' <summary>
    ''' A missing key yields an empty list. A value whose data FromCanonicalName rejects is skipped
    ''' quietly, so one bad entry does not hide the others.
    ''' </summary>
    Public Shared Function ReadSavedPapers() As List(Of PaperGeometry)
        Dim regKey As RegistryKey = _registryHelper.GetSettingKey("CustomPapers", False)
        Dim papers As List(Of PaperGeometry) = New List(Of PaperGeometry)
        If (IsNothing(regKey)) Then Return papers

        For Each name As String In regKey.GetValueNames()
            Try
                Dim paper = PaperGeometry.FromCanonicalName(CStr(regKey.GetValue(name)))
                paper.Name = name
                papers.Add(paper)
            Catch ex As Exception
            End Try
        Next
        regKey.Close()

        Return papers
    End Function

    ''' <summary>
    ''' Deletes every existing value before writing, so the registry ends up holding exactly the
    ''' papers passed in, which are the complete set to keep.
    ''' </summary>
    Private Sub WritePapers(ByVal papers As List(Of PaperGeometry))
        Dim regKey As RegistryKey = _registryHelper.GetSettingKey("CustomPapers", True)
        For Each name As String In regKey.GetValueNames()
            regKey.DeleteValue(name)
        Next
        For Each paper As PaperGeometry In papers
            paper.SaveToRegistry(regKey)
        Next
        regKey.Close()
    End Sub

    ''' <summary>
    ''' Holds the last name this form generated itself, which tells an auto-filled name apart from
    ''' one the user typed.
    ''' </summary>
    Private Property _oldCalcName As String = Nothing
    ''' <summary>
    ''' This single instance is changed in place by each edit. It is the object added to the list on
    ''' save.
    ''' </summary>
    Private Property _currentPaper As PaperGeometry = New PaperGeometry()
    Private Property _formValid As Boolean = True

    ''' <summary>
    ''' Runs on every text or unit change. A size box that fails Integer.Parse, including an empty
    ''' one, turns pink and clears _formValid.
    ''' </summary>
    Private Sub DataUpdated()
        _formValid = True
        _currentPaper.Metric = MetricUnits.Checked
        Try
            _currentPaper.Height = Integer.Parse(HeightTxtBox.Text)
            HeightTxtBox.BackColor = Color.White
        Catch ex As Exception
            _formValid = False
            HeightTxtBox.BackColor = Color.LightPink
        End Try
        Try
            _currentPaper.Width = Integer.Parse(WidthTxtBox.Text)
            WidthTxtBox.BackColor = Color.White
        Catch ex As Exception
            _formValid = False
            WidthTxtBox.BackColor = Color.LightPink
        End Try
        _currentPaper.Name = NameTxtBox.Text
        ' The name is regenerated from the sizes only when there is no earlier generated name, the
        ' name box is blank, or it still holds the generated name. A name the user typed therefore
        ' stays put.
        If _formValid AndAlso
            ((String.IsNullOrWhiteSpace(_oldCalcName) OrElse String.IsNullOrWhiteSpace(NameTxtBox.Text)) OrElse NameTxtBox.Text.Equals(_oldCalcName)) Then
            If (Not String.IsNullOrWhiteSpace(WidthTxtBox.Text) And Not String.IsNullOrWhiteSpace(HeightTxtBox.Text)) Then
                NameTxtBox.Text = _currentPaper.CanonicalName()
                _oldCalcName = NameTxtBox.Text
            End If
        End If
        ' The list is locked while the form differs from the selected paper, so unsaved edits
        ' can't be lost by picking another item.
        CustomPaperList.Enabled = Not IsModified()
    End Sub

    Private Sub MetricUnits_CheckedChanged(sender As Object, e As EventArgs) Handles MetricUnits.CheckedChanged
        If (MetricUnits.Checked) Then
            UnitsLabel1.Text = "mm"
            UnitsLabel2.Text = "mm"
        Else
            UnitsLabel1.Text = "in"
            UnitsLabel2.Text = "in"
        End If
        DataUpdated()
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        ' A size box that does not parse (pink) leaves the form invalid, and nothing is saved.
        If Not _formValid Then Return
        Dim papers As List(Of PaperGeometry) = New List(Of PaperGeometry)
        ' Stops at Count - 2 to leave out the placeholder. It also skips the selected paper, which
        ' the working copy replaces. With three papers plus the placeholder and index 1 selected,
        ' i runs 0 to 2, keeps items 0 and 2, and appends the edited paper last.
        For i As Integer = 0 To CustomPaperList.Items.Count - 2
            If (i = CustomPaperList.SelectedIndex) Then Continue For
            Dim item As PaperGeometry = TryCast(CustomPaperList.Items(i), PaperGeometry)
            If Not IsNothing(item) Then papers.Add(item)
        Next
        papers.Add(_currentPaper)
        WritePapers(papers)
        ' Reloads from the registry and selects the saved paper by name, so the list shows what
        ' was actually stored.
        InitializeCustomPaperList(_currentPaper.Name)
        WasChanged = True
    End Sub

    Private Sub InitializeCustomPaperList()
        If (False And CustomPaperList.SelectedIndex < CustomPaperList.Items.Count - 2) Then
            InitializeCustomPaperList(CustomPaperList.Items(CustomPaperList.SelectedIndex + 1).Name)
        Else
            InitializeCustomPaperList(Nothing)
        End If
    End Sub

    Private Sub InitializeCustomPaperList(selectName As String)
        CustomPaperList.Items.Clear()
        Dim selectIndex As Integer = -1
        For Each paper In ReadSavedPapers()
            CustomPaperList.Items.Add(paper)
            If (Not String.IsNullOrWhiteSpace(selectName) And paper.Name.Equals(selectName)) Then
                selectIndex = CustomPaperList.Items.Count - 1
                ' Makes the reselected paper the baseline that IsModified and Clear compare
                ' against.
                _existentPaper = paper
            End If
        Next
        ' The placeholder must stay the last item. Saving and the selection handler both find it
        ' by index Count - 1, so a saved paper is selected only once it is there.
        CustomPaperList.Items.Add(_newPaperText)
        If (String.IsNullOrWhiteSpace(selectName)) Then
            _existentPaper = Nothing
            CustomPaperList.SelectedIndex = CustomPaperList.Items.Count - 1
        ElseIf selectIndex >= 0 Then
            CustomPaperList.SelectedIndex = selectIndex
        End If
        ' Fills the form from the selection, or clears it when no saved paper is selected.
        LoadPaperToForm(_existentPaper)
    End Sub

    Public Sub New()
        ' Read before InitializeComponent, and used by the Load handler to localize the form.
        Culture = InputLanguage.CurrentInputLanguage.Culture

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Overloads Sub Form_Shown() Handles MyBase.Shown
    End Sub

    ''' <summary>
    ''' The saved paper behind the current selection, or Nothing when the placeholder is selected.
    ''' </summary>
    Private Property _existentPaper As PaperGeometry

    Private Sub CustomPaperList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CustomPaperList.SelectedIndexChanged
        ' The placeholder is always the last item, so index Count - 1 means a new paper, and
        ' Delete is disabled for it.
        Dim isNewSelected As Boolean = CustomPaperList.SelectedIndex = CustomPaperList.Items.Count - 1
        DeleteButton.Enabled = Not isNewSelected
        If isNewSelected Then
            _existentPaper = Nothing
        Else
            _existentPaper = TryCast(CustomPaperList.Items(CustomPaperList.SelectedIndex), PaperGeometry)
        End If
        LoadPaperToForm(_existentPaper)
    End Sub

    ''' <summary>
    ''' For a new paper, any text in the three boxes counts as a change. For a saved one, the unit
    ''' system, name and canonical name are compared with the working copy.
    ''' </summary>
    Private Function IsModified() As Boolean
        If IsNothing(_existentPaper) Then
            Return Not String.IsNullOrWhiteSpace(HeightTxtBox.Text + WidthTxtBox.Text + NameTxtBox.Text)
        ElseIf _existentPaper.Metric <> _currentPaper.Metric OrElse
            Not _existentPaper.Name.Equals(_currentPaper.Name) OrElse
            Not _existentPaper.CanonicalName().Equals(_currentPaper.CanonicalName()) Then
                Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Setting the text boxes raises TextChanged, so DataUpdated re-parses them into _currentPaper.
    ''' Clearing leaves empty size boxes, which show pink and block Save until filled.
    ''' </summary>
    Private Sub LoadPaperToForm(paperGeometry As PaperGeometry)
        If Not IsNothing(paperGeometry) Then
            _currentPaper.Height = paperGeometry.Height
            _currentPaper.Width = paperGeometry.Width
            _currentPaper.Metric = paperGeometry.Metric
            _currentPaper.Name = paperGeometry.Name
            HeightTxtBox.Text = CStr(paperGeometry.Height)
            WidthTxtBox.Text = CStr(paperGeometry.Width)
            If paperGeometry.Metric Then
                MetricUnits.Checked = True
            Else
                ImperialUnits.Checked = True
            End If
            NameTxtBox.Text = paperGeometry.Name
        Else
            HeightTxtBox.Text = String.Empty
            WidthTxtBox.Text = String.Empty
            NameTxtBox.Text = String.Empty
            MetricUnits.Checked = True
        End If
    End Sub

    Private Sub HeightWidthTxtChanged(sender As Object, e As EventArgs) Handles WidthTxtBox.TextChanged, HeightTxtBox.TextChanged, NameTxtBox.TextChanged
        DataUpdated()
    End Sub

    Private Sub CleanButton_Click(sender As Object, e As EventArgs) Handles CleanButton.Click
        Me.LoadPaperToForm(_existentPaper)
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        ' Delete is only enabled with a saved paper selected, which is what sets _existentPaper. A
        ' failure to delete the value is ignored, and the list is still reloaded from the
        ' registry.
        Dim regKey As RegistryKey = _registryHelper.GetSettingKey("CustomPapers", True)
        Dim keyName As String = _existentPaper.Name
        Try
            regKey.DeleteValue(keyName)
        Catch exc As Exception
        End Try
        regKey.Close()
        ' Rebuilding the list here ends with the placeholder selected and an empty form.
        InitializeCustomPaperList()
        WasChanged = True
    End Sub

    ''' <summary>
    ''' Set to True after any save or delete. Nothing in this class sets it back.
    ''' </summary>
    Public WasChanged As Boolean = False

    ''' <summary>
    ''' Built by LocalizeInterface and added as the final list item by InitializeCustomPaperList.
    ''' </summary>
    Private _newPaperText As String

    Private Sub LocalizeInterface(Culture As CultureInfo)
        Dim resManager As ResourceManager = Messages.ResourceManager
        UnitsLabel.Text = $"{resManager.GetString("UnitSystem", Culture)}: "
        MetricUnits.Text = resManager.GetString("MetricUnits", Culture)
        ImperialUnits.Text = resManager.GetString("ImperialUnits", Culture)
        WidthLabel.Text = $"{resManager.GetString("Width", Culture)}:"
        HeightLabel.Text = $"{resManager.GetString("Height", Culture)}:"
        NameLabel.Text = $"{resManager.GetString("Name", Culture)}: "
        SaveButton.Text = resManager.GetString("Save", Culture)
        CleanButton.Text = resManager.GetString("Clear", Culture)
        DeleteButton.Text = resManager.GetString("Delete", Culture)
        _newPaperText = $"<{resManager.GetString("NewPaperSize", Culture)}>"
    End Sub

    Private _Culture As CultureInfo
    Public Property Culture As CultureInfo
        Get
            Return _Culture
        End Get
        Set(value As CultureInfo)
            _Culture = value
        End Set
    End Property

    ''' <summary>
    ''' Localizes the form first, so the placeholder text exists before the list is filled, then
    ''' builds the list with the new-paper entry selected.
    ''' </summary>
    Private Sub PlotManPaperInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LocalizeInterface(_Culture)
        InitializeCustomPaperList()
        CustomPaperList.SelectedIndex = CustomPaperList.Items.Count - 1
    End Sub
End Class
