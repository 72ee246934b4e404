' Describes a paper size in whole millimetres or whole inches, and converts it to and from a
' canonical text form such as "Metric_297mm x 420mm". That text is both the fallback display name
' and the value written to the registry. FromCanonicalName parses it, CanonicalName builds it, and
' Name lays an optional custom label over it. HeightMM and WidthMM put both unit systems on a
' common millimetre scale.
Imports Microsoft.Win32

Public Class PaperGeometry
	Private Shared MetricPrefix As String = "Metric"
	Private Shared ImperialPrefix As String = "Imperial"
	Private Shared MetricUnitSym As String = "mm"
	Private Shared ImperialUnitSym As String = "''" ' two separated apostrophes (quotes)
	Private Shared DimSeparator As String = " x " 'example: 4' x 7'
	Private Shared inchesToMM As Double = 25.4 ' 1" = 25.4mm (exactly)

	''' <summary>
	''' Strips the prefix and underscore, then splits on the unit symbol. For example,
	''' "Imperial_24'' x 36''" becomes "24'' x 36''", which splits into "24" and " x 36", and the
	''' separator is removed before the second parse. A missing part, a missing separator or a
	''' non-integer value each end in the same exception.
	''' </summary>
	Public Shared Function FromCanonicalName(ByVal canName As String) As PaperGeometry
		Dim pg As PaperGeometry = New PaperGeometry

		If canName.StartsWith(MetricPrefix & "_") Then
			pg.Metric = True
		ElseIf canName.StartsWith(ImperialPrefix & "_") Then
			pg.Metric = False
		Else
			Throw New Exception(String.Format("Invalid CanonicalName: {0}", canName))
		End If

		canName = canName.Remove(0, (If(pg.Metric, MetricPrefix, ImperialPrefix).Length + 1))

		Dim dims() As String = canName.Split(New String() {If(pg.Metric, MetricUnitSym, ImperialUnitSym)}, StringSplitOptions.RemoveEmptyEntries)
		Try
			pg.Width = Integer.Parse(dims(0))
			If dims(1).StartsWith(DimSeparator) Then
				dims(1) = dims(1).Remove(0, DimSeparator.Length)
			Else
				Throw New Exception("")
			End If
			pg.Height = Integer.Parse(dims(1))
		Catch ex As Exception
			Throw New Exception(String.Format("Invalid CanonicalName: {0}", canName))
		End Try

		Return pg
	End Function

	Private Property _Name As String = Nothing

	''' <summary>
	''' A blank value, or one equal to the current canonical name, is stored as Nothing. The getter
	''' then follows later changes to the dimensions or units instead of keeping a stale label.
	''' </summary>
	Public Property Name As String
		Get
			If String.IsNullOrWhiteSpace(_Name) Then
				Return CanonicalName()
			Else
				Return _Name
			End If
		End Get
		Set(value As String)
			If String.IsNullOrWhiteSpace(value) OrElse CanonicalName().Equals(value) Then
				_Name = Nothing
			Else
				_Name = value
			End If
		End Set
	End Property

	Public Property Metric As Boolean = True
	Public Property Height As Integer = 297
	Public Property Width As Integer = 420

	Public Function CanonicalName() As String
		Dim sPrefix As String
		Dim sUnit As String

		If Metric Then
			sPrefix = MetricPrefix
			sUnit = MetricUnitSym
		Else
			sPrefix = ImperialPrefix
			sUnit = ImperialUnitSym
		End If

		'always smaller one first
		Return String.Format("{0}_{2}{1}{4}{3}{1}", sPrefix, sUnit, If(Height < Width, Height, Width), If(Height < Width, Width, Height), DimSeparator)
	End Function

	Public Sub SaveToRegistry()
		Dim settings = New Brimeto.Utils.RegistryHelper("PlotMan", False)
		Dim key = settings.GetSettingKey("CustomPapers", True)
		SaveToRegistry(key)
		key.Close()
	End Sub

	Public Sub SaveToRegistry(regKey As RegistryKey)
		' The registry entry is named by Name and holds the canonical text, so FromCanonicalName
		' can read it back.
		regKey.SetValue(Name, CanonicalName())
	End Sub

	Public Function HeightMM() As Double
		' Inches are scaled exactly, so an imperial height of 11 gives 279.4.
		Return If(Metric, Height, inchesToMM * Height)
	End Function

	Public Function WidthMM() As Double
		Return If(Metric, Width, inchesToMM * Width)
	End Function

	Public Overrides Function ToString() As String
		Dim canonical As String = CanonicalName()

		If canonical.Equals(Me.Name) Then
			Return canonical
		Else
			Return String.Format("{0} ({1})", Me.Name, canonical)
		End If
	End Function

End Class
