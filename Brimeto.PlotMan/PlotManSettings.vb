' Holds the plot options and turns raw text inputs into them, recording the problem in Failed
' instead of throwing. CheckCreate starts from defaults of 300 dpi with transparency, line weights
' and plot styles on, then overwrites fields as each check passes. An empty block list means the
' whole drawing is plotted to its extents.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PlotManSettings

	Public Enum FailReason
		None
		NoBlockSelected
		ZoomExtentsAndBlock
		InvalidResolution
		NoPaperSelected
	End Enum

	Public BlockNames As List(Of String)
	Public PaperData As Dictionary(Of String, String)
	Public Quality As Integer
	Public Failed As FailReason


	Public UseTransparency As Boolean
	Public UseLineWeights As Boolean
	Public UsePlotStyles As Boolean
	Public Shared ReadOnly Property PaperPrefix As String = "PlotMan_"
	Public PreprocessArabic As Boolean

	Public ReadOnly Property ZoomExtents As Boolean
		Get
			' True when no block names are held. CheckCreate produces this when "*Zoom Extents*"
			' is the only entry.
			Return IsNothing(BlockNames) OrElse BlockNames.Count = 0
		End Get
	End Property

	Public Sub New(ByVal Failed As FailReason)
		Me.BlockNames = New List(Of String)
		Me.PaperData = New Dictionary(Of String, String)
		Me.Quality = 300
		Me.Failed = FailReason.None
		Me.UseTransparency = True
		Me.UseLineWeights = True
		Me.UsePlotStyles = True
		Me.PreprocessArabic = False

		Me.Failed = Failed
	End Sub

	Public Shared ReadOnly Property ZoomExtentsText As String
		Get
			Return "*Zoom Extents*"
		End Get
	End Property

	Public Shared Function CheckCreate(BlockNames As String, PaperData As Dictionary(Of String, String), Quality As String, UseTransparency As Boolean, UseLineWeights As Boolean, UsePlotStyle As Boolean, PreprocessArabic As Boolean) As PlotManSettings
		' Each failed check returns at once. Failed therefore holds the first problem found.
		Dim rv As New PlotManSettings(FailReason.None)
		rv.UseTransparency = UseTransparency
		rv.UseLineWeights = UseLineWeights
		rv.UsePlotStyles = UsePlotStyle
		rv.PreprocessArabic = PreprocessArabic

		'check Block names are specified
		If String.IsNullOrWhiteSpace(BlockNames) Then
			rv.Failed = FailReason.NoBlockSelected
			Return rv
		End If
		' Names must be separated by a comma and a space, so "A, B" yields two names while "A,B"
		' stays a single name.
		Dim s() As String = BlockNames.Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries)
		If IsNothing(s) Or s.Count = 0 Then
			rv.Failed = FailReason.NoBlockSelected
			Return rv
		End If
		rv.BlockNames = New List(Of String)(s)
		If s.Contains(ZoomExtentsText) Then
			If s.Count > 1 Then
				rv.Failed = FailReason.ZoomExtentsAndBlock
				Return rv
			Else
				s = Nothing
				rv.BlockNames = New List(Of String)
			End If
		End If


		'check Quality
		Dim dpi As Integer = -1
		Try
			' Expects text such as "300 dpi". A value below 100, or text that does not parse as an
			' integer, sets InvalidResolution.
			dpi = Integer.Parse(Quality.Replace(" dpi", ""))

			'check valid range - rv.Failed is already = None by default to accept it.
			If dpi < 100 Then Throw New Exception("Invalid resolution")
		Catch
			rv.Failed = FailReason.InvalidResolution
			Return rv
		End Try
		rv.Quality = dpi

		'check Paper Data
		If IsNothing(PaperData) OrElse PaperData.Keys.Count = 0 Then
			rv.Failed = FailReason.NoPaperSelected
			Return rv
		End If
		' Copied so that later changes to the caller's dictionary do not reach the settings.
		rv.PaperData = New Dictionary(Of String, String)(PaperData)

		Return rv
	End Function
End Class
