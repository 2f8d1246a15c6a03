Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports garleDor.Abstracts.CommonShared

Imports System.Xml.Linq
Imports garleDor.Abstracts
Imports garleDor.Interfaces

Partial Public NotInheritable Class ValueBenchmarkControl
	Inherits System.Windows.Controls.UserControl
	Implements garleDor.Interfaces.ISaveLoadCustomControlSettingResponse
	Implements garleDor.Interfaces.ILayout
	Implements IDisposable

	Private MyIsLoading As Boolean = False
	Private WithEvents _ValueBenchmark As ValueBenchmark

	''' <summary>
	''' The default New ValueBenchmark is built once at registration and shared, so each control
	''' sets its own in New.
	''' </summary>
	Public Shared ValueBenchmarkProperty As DependencyProperty = DependencyProperty.Register("ValueBenchmark", GetType(ValueBenchmark), GetType(ValueBenchmarkControl), New FrameworkPropertyMetadata(New ValueBenchmark, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnValueBenchmarkPropertyChanged)))


	Public Event OnSaveCustomControlSettingRequest As ISaveLoadCustomControlSettingResponse.OnSaveCustomControlSettingRequestEventHandler Implements garleDor.Interfaces.ISaveLoadCustomControlSettingResponse.OnSaveCustomControlSettingRequest
	Private MyIsDisposed As Boolean

	Public Sub New()

		' Set before InitializeComponent so bindings like ValueBenchmark.Weight resolve against
		' this control.
		Me.DataContext = Me
		' Its own value, so loading settings into it leaves the shared default unchanged.
		Me.ValueBenchmark = New ValueBenchmark

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Code nach dem Aufruf von InitializeComponent() hinzu.
		InitList()
	End Sub

	Private Sub InitList()

		' Offers every EnumOperatorTypes value; the selection binds to ValueComparerMode.
		Me.InputOperator.ItemsSource = [Enum].GetValues(EnumOperatorTypes.Greater_Than.GetType)

	End Sub

	Public Sub LoadLayout(e As XElement) Implements ILayout.LoadLayout

		' MyIsLoading keeps SaveToCustomControlXElement from raising save requests while loading.
		MyIsLoading = True

		MyIsLoading = False

	End Sub

	Public Sub SaveLayout(e As XElement) Implements ILayout.SaveLayout

	End Sub

	Private Shared Function OnValueBenchmarkPropertyChanged(d As System.Windows.DependencyObject, e As Object) As Object
		CType(d, ValueBenchmarkControl).propertyChangedCallback(d, e)
	End Function

	Private Sub propertyChangedCallback(d As System.Windows.DependencyObject, e As DependencyPropertyChangedEventArgs)
		_ValueBenchmark = CType(e.NewValue, ValueBenchmark)
	End Sub

	<Bindable(True)>
	Public Property ValueBenchmark As ValueBenchmark
		Get
			Return CType(GetValue(ValueBenchmarkProperty), ValueBenchmark)
		End Get
		Set(ByVal value As ValueBenchmark)
			SetValue(ValueBenchmarkProperty, value)
		End Set
	End Property

	Private Sub SaveToCustomControlXElement()

		If Not MyIsLoading Then
			SaveAllChangesToCustomControlXElement()
		End If

	End Sub

	Private Sub SaveAllChangesToCustomControlXElement()
		' A fresh element named ValueBenchmarkSettings is sent with this control as sender.
		Dim n As XElement = SuperSubBaseAbstract.CreateNewByName("ValueBenchmarkSettings")
		RaiseEvent OnSaveCustomControlSettingRequest(n, Me)
	End Sub

	Public Sub LoadCustomControlSetting(e As XElement) Implements ISaveLoadCustomControlSettingResponse.LoadCustomControlSetting
		' Exceptions from creating or copying the object are swallowed, so a bad element raises
		' nothing to the caller.
		Try
			Dim o As Object = SuperSubBaseAbstract.CreateObjectInstance(e)
			ValueBenchmark.CopyFrom(CType(o, SuperSubBaseAbstract))
		Catch ex As Exception

		End Try
	End Sub

	Public Sub UpdateFromDependancy()

	End Sub

	Private Sub OnValueBenchmarkChanged()
		RaiseEvent ValueBenchmarkChanged(Me, Nothing)
	End Sub

	Public Event ValueBenchmarkChanged(sender As Object, e As System.Windows.RoutedEventArgs)


	' IDisposable

	Protected Sub Dispose(disposing As Boolean)
		If Not Me.MyIsDisposed Then
		End If
		' Set on every call, so repeated Dispose calls only set the flag again.
		Me.MyIsDisposed = True
	End Sub

	' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Ändern Sie diesen Code nicht. Fügen Sie oben Bereinigungscode in Dispose(ByVal disposing As Boolean) ein.
		Dispose(True)
	End Sub


	''' <summary>
	''' Forwards property changes of _ValueBenchmark as ValueBenchmarkChanged with Nothing as event
	''' args.
	''' </summary>
	Private Sub _ValueBenchmark_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _ValueBenchmark.PropertyChanged
		OnValueBenchmarkChanged()
	End Sub

End Class
