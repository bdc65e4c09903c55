' Lazily creates and caches one shared instance of this form, replacing it when missing or
' disposed, and gives the application's startup folder.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.IO

Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form
#Region "Default Instance"

    Public Shared Property DefInstance() As fGencalc
        Get
            ' A disposed form cannot be shown again, so a closed instance is replaced on next
            ' access.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag stays True only while the constructor runs.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New fGencalc()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As fGencalc)
            m_vb6FormDefInstance = Value
        End Set
    End Property

#End Region
#Region "Symbol & Path & FileNames"

    Private Function AppPath() As String
        Return Application.StartupPath
    End Function

#End Region
End Class
