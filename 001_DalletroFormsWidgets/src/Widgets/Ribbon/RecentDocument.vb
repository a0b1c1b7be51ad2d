Imports System.ComponentModel

Namespace Widgets.Ribbon


    ''' <summary>
    ''' Represents a recently opened document
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecentDocument

        ''' <summary>
        ''' The <see cref="RecentDocument">RecentDocument</see> full file name
        ''' </summary>
        ''' <remarks></remarks>
        Dim sFileName As String

        ''' <summary>
        ''' Creates a new instance of the <see cref="RecentDocument">RecentDocument</see> widget
        ''' </summary>
        ''' <param name="_File">The <see cref="RecentDocument">RecentDocument</see> full file name</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal _File As String)
            ' The file name is stored as given, with no check for Nothing or an empty string.
            Me.sFileName = _File
        End Sub

        ''' <summary>
        ''' Gets or sets the File Name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FileName() As String
            Get
                Return Me.sFileName
            End Get
            Set(ByVal value As String)
                ' RecentDocument does not implement INotifyPropertyChanged, so changing the name
                ' here raises no ListChanged in RecentDocumentsCollection.
                Me.sFileName = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Represents a collecetion of recently opened documents
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecentDocumentsCollection
        Inherits BindingList(Of RecentDocument)

    End Class
End Namespace
