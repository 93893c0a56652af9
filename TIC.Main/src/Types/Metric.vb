' Holds a window's location and size: Update and the constructor copy them from a form, and Apply
' writes them back to one.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization

Namespace Types

<Serializable()> <XmlInclude(GetType(Point))> <XmlInclude(GetType(Size))>
Public Class Metric

#Region "Public Properties"

	Public Property Location As Point
	Public Property Size As Size

#End Region

#Region "Methods"

	Public Sub Update(ByVal form As Form)
		If form Is Nothing Then Exit Sub
		' Only a normal window is recorded, so maximized or minimized bounds never replace the
		' saved ones.
		If form.WindowState = FormWindowState.Normal Then
			Me.Location = form.Location
			Me.Size = form.Size
		End If
	End Sub

	Public Sub Apply(ByVal form As Form)
		Apply(form, False)
	End Sub

	Public Sub Apply(ByVal form As Form, ByVal ignoreSize As Boolean)
		' An empty Size (width and height both zero, as after the parameterless constructor) means
		' nothing was saved yet, so the form's current bounds are recorded instead of applied.
		If Me.Size.IsEmpty = False Then
			If form.WindowState = FormWindowState.Normal Then
				form.Location = Me.Location
				If ignoreSize = False Then form.Size = Me.Size
			End If
		Else
			Update(form)
		End If
	End Sub

	Public Sub New(ByVal form As Form)
		If form Is Nothing Then Exit Sub
		Me.Location = form.Location
		Me.Size = form.Size
	End Sub

	Public Sub New()

	End Sub

#End Region

End Class


End Namespace
