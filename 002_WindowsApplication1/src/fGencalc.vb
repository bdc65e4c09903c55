' Declares a Windows Forms window and serves as the program's entry point. Main creates one
' instance and runs it until it closes. The constructor may record that instance in a shared
' default-instance field before the designer setup builds the controls. Dispose releases the
' designer component container along with the form. A group of fields, many of them late-bound
' Object values, holds state shared by the form's instance methods.
Imports System.ComponentModel
Imports System.Data.OleDb


Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Every control field is declared WithEvents, so any method with a Handles clause on it is
    ''' attached or detached automatically whenever the field is assigned.
    ''' </summary>
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem40 As System.Windows.Forms.MenuItem
    Friend WithEvents cbCancel As System.Windows.Forms.Button
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem41 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem38 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem43 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem45 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem47 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem48 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem49 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem50 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem51 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem52 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem53 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem54 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem55 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem56 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Unlike most controls here, this label is Public, so code outside the class can read or
    ''' change it through a form reference.
    ''' </summary>
    Public WithEvents lblCompleted As System.Windows.Forms.Label
    Friend WithEvents MenuItem57 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem58 As System.Windows.Forms.MenuItem
    Public WithEvents lblOf As System.Windows.Forms.Label
    Friend WithEvents MenuItem59 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem60 As System.Windows.Forms.MenuItem
    Friend WithEvents lblAt As System.Windows.Forms.Label
    Friend WithEvents MenuItem61 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem62 As System.Windows.Forms.MenuItem
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents MenuItem63 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem64 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents MenuItem65 As System.Windows.Forms.MenuItem
    Friend WithEvents mMenu As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem66 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem67 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem68 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem71 As System.Windows.Forms.MenuItem
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuItem72 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem69 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem70 As System.Windows.Forms.MenuItem
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MenuItem73 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem74 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem75 As System.Windows.Forms.MenuItem
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem76 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem77 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem78 As System.Windows.Forms.MenuItem
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem79 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem80 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem81 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem82 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem83 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem84 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem85 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem86 As System.Windows.Forms.MenuItem
    Friend WithEvents TbxWorking As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This field is Public but not WithEvents, so no Handles clauses can bind to it; other code
    ''' can reach it through the form.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' This is a Shared field, so one value is shared by every fGencalc instance; the constructor
    ''' sets it only once, while it is still Nothing.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As fGencalc
    ''' <summary>
    ''' When this is True, the next instance constructed while no default exists becomes the
    ''' default, whatever the entry point is.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its COM-based features such as the
    ''' clipboard and common dialogs. Application.Run pumps messages until this form closes and then
    ''' returns, which ends the program.
    ''' </summary>
    <System.STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New fGencalc)
    End Sub

    ''' <summary>
    ''' The default instance is decided before InitializeComponent runs, so the field may point at a
    ''' form whose controls are not built yet.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Once a default exists, later instances skip this block entirely and never replace it.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' If the assembly has no entry point, EntryPoint is Nothing and the property
                ' access throws. The empty Catch swallows that, and the form is simply not made
                ' the default.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call. On the finalizer path it is False,
        ' and the managed components must not be touched.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's window handle and child controls are
        ' always released.
        MyBase.Dispose(Disposing)
    End Sub
#End Region

#Region "Variables"
    Public Culdefault As String
    ''' <summary>
    ''' With no As clause the elements are Object, and the bound 10 gives eleven slots, indexed 0
    ''' through 10.
    ''' </summary>
    Private Slashpos(10)
    Private Arraydim As Object
    Private Ed As String
    Private Evalline As String
    Private Evallinetrim As String
    Private Exptrtline As String
    ''' <summary>
    ''' With no As clause this is Object, so arithmetic or comparison on it is resolved late, at run
    ''' time.
    ''' </summary>
    Private Edlen
    ''' <summary>
    ''' In this multi-name declaration, each As applies only to the name before it. Slashnum has no
    ''' As of its own and is therefore Object.
    ''' </summary>
    Private Indexp As String, L As Object, Numargs As Object, Prog As String, Slashnum

    Private Atfound As String
    ''' <summary>
    ''' ErrObject is the Visual Basic runtime type of the Err object, so this field can hold a
    ''' reference to error information.
    ''' </summary>
    Private Inumber As ErrObject
    ''' <summary>
    ''' This field is Public and untyped, so it is Object and can be read or written from outside
    ''' the form.
    ''' </summary>
    Public iloop
#End Region

End Class
