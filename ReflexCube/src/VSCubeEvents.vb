''' -----------------------------------------------------------------------------
''' <summary>
''' Event arguments raised when a cube header item has been clicked.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class VSCubeHeaderClicEventArgs
    Inherits EventArgs

    Private mvarHeaderBox As VSCubeHeaderBox
    Private mvarMouseButton As Windows.Forms.MouseButtons
    Private mvarX As Integer
    Private mvarY As Integer

    ''' <summary>
    ''' The values are stored as passed. The class does not validate them, so HeaderBox may be
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal HeaderBox As VSCubeHeaderBox, ByVal MouseButton As Windows.Forms.MouseButtons, ByVal X As Integer, ByVal Y As Integer)
        MyBase.New()
        mvarHeaderBox = HeaderBox
        mvarMouseButton = MouseButton
        mvarX = X
        mvarY = Y
    End Sub

    ''' <summary>
    ''' Header but clicked
    ''' </summary>
    Public ReadOnly Property HeaderBox() As VSCubeHeaderBox
        Get
            Return mvarHeaderBox
        End Get
    End Property

    ''' <summary>
    ''' Mouse button
    ''' </summary>
    Public ReadOnly Property MouseButton() As Windows.Forms.MouseButtons
        Get
            Return mvarMouseButton
        End Get
    End Property

    ''' <summary>
    ''' X cordinate relative to the control
    ''' </summary>
    ReadOnly Property X() As Integer
        Get
            Return mvarX
        End Get
    End Property

    ''' <summary>
    ''' Y cordinate relative to the control
    ''' </summary>
    ReadOnly Property Y() As Integer
        Get
            Return mvarY
        End Get
    End Property
End Class

''' <summary>
''' Event arguments sent when an event occurs on a cube
''' </summary>
Public Class VSCubeCellClicEventArgs
    Inherits EventArgs

    Private mvarCell As VSCubeCell
    Private mvarMouseButton As Windows.Forms.MouseButtons
    Private mvarX As Integer
    Private mvarY As Integer

    ''' <summary>
    ''' The values are stored as passed. Cell may be Nothing, and X and Y are not checked against
    ''' the cube bounds.
    ''' </summary>
    Public Sub New(ByVal Cell As VSCubeCell, ByVal MouseButton As Windows.Forms.MouseButtons, ByVal X As Integer, ByVal Y As Integer)
        MyBase.New()
        mvarCell = Cell
        mvarMouseButton = MouseButton
        mvarX = X
        mvarY = Y
    End Sub

    ''' <summary>
    ''' Qube cell on which the event occured.
    ''' </summary>
    Public ReadOnly Property Cell() As VSCubeCell
        Get
            Return mvarCell
        End Get
    End Property

    ''' <summary>
    ''' Mouse button on which the event occured.
    ''' </summary>
    Public ReadOnly Property MouseButton() As Windows.Forms.MouseButtons
        Get
            Return mvarMouseButton
        End Get
    End Property

    ''' <summary>
    ''' X cordinate relative to the cube.
    ''' </summary>
    ReadOnly Property X() As Integer
        Get
            Return mvarX
        End Get
    End Property

    ''' <summary>
    ''' Y cordinate relative to the cube.
    ''' </summary>
    ReadOnly Property Y() As Integer
        Get
            Return mvarY
        End Get
    End Property
End Class

''' <summary>
''' Event arguments sent when a cube is about to be built. Listen to this event
''' in order to process specific task such as cleanning temp tables... ect.
''' </summary>
Public Class VSCubeBuildConfirmEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Cancel and NoDrawing start False, so a build goes ahead and is drawn unless a handler sets
    ''' them.
    ''' </summary>
    Private mvarCancel As Boolean
    Private mvarNoDrawing As Boolean
    Private mvarErrorNumber As Integer
    Private mvarCellsCount As Integer

    ''' <summary>
    ''' ErrorNumber and CellsCount are fixed here. Cancel and NoDrawing are the only values a
    ''' handler can change.
    ''' </summary>
    Public Sub New(ByVal ErrorNumber As Integer, ByVal CellsCount As Integer)
        MyBase.New()
        mvarErrorNumber = ErrorNumber
        mvarCellsCount = CellsCount
    End Sub

    ''' <summary>
    ''' Build error number :
    ''' 1  : No cube definition
    ''' 2  : No cube data
    ''' 3  : Unable to create XVA
    ''' 4  : Not empty XVA
    ''' 5  : No columns
    ''' 20 : Unknown error
    ''' </summary>
    Public ReadOnly Property ErrorNumber() As Integer
        Get
            ' The codes in the summary are not checked here, so any integer passed to the
            ' constructor is returned as given.
            Return mvarErrorNumber
        End Get
    End Property

    ''' <summary>
    ''' Cells count
    ''' </summary>
    Public ReadOnly Property CellsCount() As Integer
        Get
            Return mvarCellsCount
        End Get
    End Property

    ''' <summary>
    ''' When set to True, the cube will no build
    ''' </summary>
    Public Property Cancel() As Boolean
        Get
            Return mvarCancel
        End Get
        Set(ByVal Value As Boolean)
            ' This setter only stores the flag. The build stops only if the code that raised the
            ' event reads Cancel back after the handlers return.
            mvarCancel = Value
        End Set
    End Property

    ''' <summary>
    ''' Set this property to 'True' when the cube does not need to be drawn, (it's only a 
    ''' description, another process build the cube or used to formula synchronisation...etc)
    ''' </summary>
    Public Property NoDrawing() As Boolean
        Get
            Return mvarNoDrawing
        End Get
        Set(ByVal Value As Boolean)
            ' Like Cancel, this only records the request for the code that raised the event to
            ' read.
            mvarNoDrawing = Value
        End Set
    End Property
End Class

''' <summary>
''' When computing the cube, raise several steps writing information of what 
''' the control is doing behind the scene.
''' </summary>
Public Class VSCubeProcessingStepEventArgs
    Inherits EventArgs

    Private mvarCancel As Boolean
    Private mvarStepPourcent As Integer
    Private mvarStepText As String

    ''' <summary>
    ''' StepPourcent is not range-checked, so values below 0 or above 100 reach handlers unchanged.
    ''' StepText may be Nothing.
    ''' </summary>
    Public Sub New(ByVal StepPourcent As Integer, ByVal StepText As String)
        MyBase.New()
        mvarStepPourcent = StepPourcent
        mvarStepText = StepText
    End Sub

    ''' <summary>
    ''' Step description
    ''' </summary>
    Public ReadOnly Property StepText() As String
        Get
            Return mvarStepText
        End Get
    End Property

    ''' <summary>
    ''' Pourcentage of the process
    ''' </summary>
    Public ReadOnly Property StepPourcent() As Integer
        Get
            Return mvarStepPourcent
        End Get
    End Property

    ''' <summary>
    ''' When set to True, the operation will be canceled.
    ''' </summary>
    Public Property Cancel() As Boolean
        Get
            Return mvarCancel
        End Get
        Set(ByVal Value As Boolean)
            ' All handlers of one raise share this instance, so a later handler can set back to
            ' False a Cancel an earlier one set to True.
            mvarCancel = Value
        End Set
    End Property
End Class

Public Delegate Sub VSCubeCellClicEventHandler(ByVal sender As Object, ByVal e As VSCubeCellClicEventArgs)

Public Delegate Sub VSCubeHeaderClicEventHandler(ByVal sender As Object, ByVal e As VSCubeHeaderClicEventArgs)

''' <summary>The handler answers through e (Cancel, NoDrawing).</summary>
Public Delegate Sub VSCubeBuildConfirmEventHandler(ByVal sender As Object, ByRef e As VSCubeBuildConfirmEventArgs)

''' <summary>The handler may stop the processing through e.Cancel.</summary>
Public Delegate Sub VSCubeProcessingStepEventHandler(ByVal sender As Object, ByRef e As VSCubeProcessingStepEventArgs)
