' Holds the caption strings used by the toolkit as shared, process-wide values with uppercase
' English defaults. Each property reads and writes its own shared field, so a value set once is
' seen by every widget and every instance, including the one ToolkitManager holds. The Localizable
' attribute marks them for localization tooling.
Imports System.ComponentModel

Namespace Widgets
    Public Class ToolkitLanguage

        Private Shared sToday As String = "TODAY"
        Private Shared sContextualHelp As String = "CONTEXTUAL HELP"
        Private Shared sRecentDocuments As String = "RECENT DOCUMENTS"

        <Localizable(True)> _
        Public Shared Property RecentDocuments() As String
            Get
                Return ToolkitLanguage.sRecentDocuments
            End Get
            Set(ByVal value As String)
                ToolkitLanguage.sRecentDocuments = value
            End Set
        End Property


        <Localizable(True)> _
        Public Shared Property Today() As String
            Get
                Return ToolkitLanguage.sToday
            End Get
            Set(ByVal value As String)
                ToolkitLanguage.sToday = value
            End Set
        End Property

        <Localizable(True)> _
        Public Shared Property ContextualHelp() As String
            Get
                Return ToolkitLanguage.sContextualHelp
            End Get
            Set(ByVal value As String)
                ToolkitLanguage.sContextualHelp = value
            End Set
        End Property


    End Class
End Namespace
