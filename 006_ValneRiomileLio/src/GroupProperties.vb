' Wraps a Server.Group as an object for a property grid. Name and Description are copied from the
' group when the object is built, and their setters raise Changed. Assignments opens the nested
' AssignmentsEditor, a modal UITypeEditor that shows AssignmentEditor and sets the instance's
' AssignmentsChanged flag when the dialog reports changes. Playlists and Tickers sit in Shared
' fields, so every instance and the editor see the same two collections. AssignmentCollection is a
' typed list of PlaylistAssignment with a ';'-separated string form, and
' AssignmentCollectionConverter maps strings to and from that form.
Imports System.ComponentModel
Imports System.Design
Imports System.Collections.Generic
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Public Class GroupProperties
    ''' <summary>
    ''' AssignmentsEditor reads this through context.Instance._group to tell the dialog which group
    ''' it edits.
    ''' </summary>
    Public _group As Server.Group
    <Category("Identification"), _
         Description("Enter the name of the group"), _
         Bindable(False), _
         DesignOnly(False), _
         DefaultValue(""), _
         [ReadOnly](False), _
         Browsable(True)> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' Changed is raised on every set, even when the value is unchanged. The new name stays
            ' here and is not written to _group by this setter.
            _name = value
            RaiseEvent Changed()
        End Set
    End Property

    Private _name As String


    <Category("Identification"), _
        Description("Enter the description of the group"), _
        Bindable(False), _
        DesignOnly(False), _
        DefaultValue(""), _
        [ReadOnly](False), _
        Browsable(True)> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
            RaiseEvent Changed()
        End Set
    End Property
    Private _description As String
    Public Sub New(ByVal value As Server.Group)
        _group = value
        ' Name and description are copied once, so later changes to the group object do not show
        ' here.
        _name = value.Name
        _description = value.Description
        ' A new group's properties start with unchanged assignments.
        AssignmentsChanged = False
    End Sub
    ''' <summary>
    ''' These fields are Shared, so setting Playlists or Tickers on any instance replaces the
    ''' collection for all instances and for AssignmentsEditor.
    ''' </summary>
    Public Shared _playlists As Collection
    Public Shared _Tickers As Collection

    <Category("Playlists"), _
        Description("Assigned playlists to this group of players."), _
        Bindable(False), _
        DesignOnly(False), _
        DefaultValue(""), _
        [ReadOnly](False), _
        Browsable(True), _
        Editor(GetType(AssignmentsEditor), _
        GetType(UITypeEditor))> _
    Public Property Assignments() As Collection
        Get
            Return _Assignments
        End Get
        Set(ByVal value As Collection)
            ' Changed is raised before the new collection is stored, so handlers still read the
            ' old one. It fires only while this object's AssignmentsChanged flag is True.
            If AssignmentsChanged Then
                RaiseEvent Changed()
            End If
            _Assignments = value
        End Set
    End Property
    ''' <summary>
    ''' One per GroupProperties instance, so per group tab. Each constructor resets it to False,
    ''' and both assignment editors set it.
    ''' </summary>
    Public AssignmentsChanged As Boolean
    Private _Assignments As Collection

    <Category("Current playlist"), _
        Description("Sequence within the filename, if available with this file type."), _
        Bindable(False), _
        DesignOnly(False), _
        DefaultValue(""), _
        [ReadOnly](True), _
        Browsable(False)> _
    Public Property Playlists() As Collection
        Get
            Return _playlists
        End Get
        Set(ByVal value As Collection)
            ' This writes the Shared field, so every GroupProperties instance returns the new
            ' collection afterwards.
            _playlists = value
        End Set
    End Property

    <Category("Current playlist"), _
        Description("Sequence within the filename, if available with this file type."), _
        Bindable(False), _
        DesignOnly(False), _
        DefaultValue(""), _
        [ReadOnly](True), _
        Browsable(False)> _
    Public Property Tickers() As Collection
        Get
            Return _Tickers
        End Get
        Set(ByVal value As Collection)
            _Tickers = value
        End Set
    End Property
    Public Event Changed()

    Friend Class AssignmentsEditor
        Inherits UITypeEditor
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            ' Modal makes the property grid show a button that opens a dialog through EditValue.
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim edSvc As IWindowsFormsEditorService = provider.GetService(GetType(IWindowsFormsEditorService))
            ' Without the editor service no dialog can be shown, so Nothing is returned instead of
            ' the current value.
            If edSvc Is Nothing Then Return Nothing
            Dim gv As Collection
            If value Is Nothing Then
                gv = Nothing
            Else
                ' With Option Strict off this is an implicit cast, which throws
                ' InvalidCastException if the value is not a Collection.
                gv = value
            End If
            Dim f As New AssignmentEditor
            ' context.Instance is typed Object, so _group here and AssignmentsChanged below are
            ' reached by late binding and must exist on the instance.
            f.Group = context.Instance._group
            f.Playlists = GroupProperties._playlists
            f.Tickers = GroupProperties._Tickers
            f.Assignments = gv
            If edSvc.ShowDialog(f) = DialogResult.OK Then
                ' On OK the dialog's collection is returned even if nothing changed, and the flag
                ' is set only when f.Changed is True. On Cancel the original value comes back.
                value = f.Assignments
                If f.Changed Then
                    context.Instance.AssignmentsChanged = True
                End If
            End If
            Return value
        End Function
    End Class


    Public Class AssignmentCollection
        Inherits CollectionBase

        Default Public Property Item(ByVal index As Integer) As PlaylistAssignment
            Get
                ' The index is zero-based, as in CollectionBase's inner List.
                Return CType(List(index), PlaylistAssignment)
            End Get
            Set(ByVal value As PlaylistAssignment)
                List(index) = value
            End Set
        End Property


        Public Sub Add(ByVal value As PlaylistAssignment)
            List.Add(value)
        End Sub

        Public Function IndexOf(ByVal value As PlaylistAssignment) As Integer
            Return List.IndexOf(value)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As PlaylistAssignment)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As PlaylistAssignment)
            List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As PlaylistAssignment) As Boolean
            Return List.Contains(value)
        End Function

        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            ' The type check is exact, so a class derived from PlaylistAssignment is rejected. A
            ' Nothing value fails at GetType before the check.
            If value.GetType IsNot GetType(PlaylistAssignment) Then
                Throw New ArgumentException("Value must be of type Assignment.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            If value.GetType IsNot GetType(PlaylistAssignment) Then
                Throw New ArgumentException("Value must be of type Assignment.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            If newValue.GetType IsNot GetType(PlaylistAssignment) Then
                Throw New ArgumentException("New value must be of type Assignment.", "newValue")
            End If
        End Sub

        Protected Overrides Sub OnValidate(ByVal value As Object)
            ' CollectionBase calls OnValidate before each insert, remove and set, so this check
            ' runs ahead of the matching On method.
            If value.GetType IsNot GetType(PlaylistAssignment) Then
                Throw New ArgumentException("Value must be of type Assignment.", "value")
            End If
        End Sub
        Sub New()
        End Sub
        Sub New(ByVal txt As String)
            ' Each ';'-separated segment yields one new PlaylistAssignment. For example, "a;b"
            ' gives two entries and "" gives one, because Split returns a single empty segment.
            ' The segment text appears only in the error message.
            Dim arr As String() = txt.Split(";"c)
            For Each line In arr
                Try
                    List.Add(New PlaylistAssignment)
                Catch
                    ' Any failure while adding is rethrown as InvalidCastException that names the
                    ' segment, and the original exception is not kept.
                    Throw New InvalidCastException("Invalid Assignment serialization '" & line & "'")
                End Try
            Next
        End Sub
        Public Overrides Function ToString() As String
            Dim s As String = ""
            ' Each item is prefixed with ';' and the leading separator is cut afterwards. For
            ' example, items "x" and "y" build ";x;y" and return "x;y", while an empty list
            ' returns "".
            For Each pa As PlaylistAssignment In List
                s &= ";" & pa.ToString
            Next
            If s.Length > 0 Then
                s = s.Substring(1)
            End If
            Return s
        End Function
    End Class


    Public Class AssignmentCollectionConverter
        Inherits TypeConverter

        Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            ' Only String gets special handling in either direction. Other types fall back to the
            ' base TypeConverter.
            If sourceType.Equals(GetType(String)) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType.Equals(GetType(String)) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf (value) Is String Then
                Dim s As String = CType(value, String)
                ' Parsing is left to the AssignmentCollection string constructor, which gives one
                ' entry per ';' segment.
                Return New AssignmentCollection(s)
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, _
    ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType.Equals(GetType(String)) Then
                ' For an AssignmentCollection this yields the ';'-joined form from its ToString
                ' override.
                Return value.ToString
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            ' Returning True lets a property grid expand the value into sub-properties.
            Return True
        End Function

        Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal Attribute() As Attribute) As PropertyDescriptorCollection
            ' The sub-properties are the value's own properties as TypeDescriptor reports them.
            ' The attribute filter is not passed on.
            Return TypeDescriptor.GetProperties(value)
        End Function
    End Class
End Class
