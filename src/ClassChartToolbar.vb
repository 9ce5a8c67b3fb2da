' Holds the display settings for a chart's toolbars and right-click menu: where the main and
' data-view toolbars sit, how large their buttons are, which buttons show, and which menu and
' edit-button entries are enabled. Each setting is a private field with a default, exposed through
' a property whose setter stores the value and raises PropertyChanged with a name string so that a
' listener can react. The class does its own serialization: GetObjectData writes a version number
' and then every setting under fixed string keys. The protected constructor reads the version
' first and then only the keys that data of that version contains. Settings missing from older
' data keep their field defaults, except for a few that the constructor sets explicitly or derives
' from another setting.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Microsoft.VisualBasic

''' <summary>
''' Because the class is Serializable and implements ISerializable, a formatter calls GetObjectData
''' to save an instance and the protected two-argument constructor to rebuild one, instead of
''' copying fields on its own. The Category and Description attributes label the object when it
''' appears as a property in a property grid, and ToString supplies the one-line summary shown
''' there.
''' </summary>
<Serializable(), CategoryAttribute("OPC Systems"), Description("Chart Toolbar")> _
Public Class ClassChartToolbar
    Implements ISerializable
#Region "Class fields"
    '-------------
    ' Properties
    '-------------
    ' A delegate type for hooking up change notifications.
    Public Event PropertyChanged(ByVal propertyName As String)

#Region "Properties Variables"
    ''' <summary>
    ''' These initializers give a new instance its defaults. VB runs field initializers in every
    ''' constructor, including the deserializing one, so any setting that older stored data lacks
    ''' starts from these values before the versioned reads overwrite the ones that are present.
    ''' Both toolbars start at the Top position.
    ''' </summary>
    Private m_Position As ToolbarPositionTypes = ToolbarPositionTypes.Top
    ''' <summary>
    ''' The data-view toolbar position is stored only from version 9 on; older data gets Top from
    ''' the constructor's Else branch.
    ''' </summary>
    Private m_DataViewPosition As ToolbarPositionTypes = ToolbarPositionTypes.Top

    ''' <summary>
    ''' m_Visible decides what ToString returns. For data stored before version 8 it also seeds
    ''' m_HistoryToolbarVisible.
    ''' </summary>
    Private m_Visible As Boolean = True
    Private m_HistoryToolbarVisible As Boolean = True
    ''' <summary>
    ''' This is the only flag that starts False. Data older than version 8 leaves it False, because
    ''' the constructor's fallback for that version sets only m_HistoryToolbarVisible.
    ''' </summary>
    Private m_HistoryToolbarVisibleAtRuntime As Boolean = False

    ''' <summary>
    ''' This is the master switch for the right-click menu and is stored from version 2 on. Most of
    ''' the per-entry switches below only arrived in version 5, so data from versions 2 to 4 can
    ''' turn the menu off while every entry flag keeps its True default.
    ''' </summary>
    Private m_EnableRuntimeMenu As Boolean = True

    Private m_EnableRuntimeMenuHistory As Boolean = True

    ''' <summary>
    ''' A group flag followed by one flag per sub-entry. Nothing in this class links them, so
    ''' setting the group flag to False leaves each sub-entry flag as it was; any combined effect is
    ''' up to the code that reads these properties.
    ''' </summary>
    Private m_EnableRuntimeMenuModifyChart As Boolean = True
    Private m_EnableRuntimeMenuModifyChartPens As Boolean = True
    Private m_EnableRuntimeMenuModifyChartUpdateRates As Boolean = True
    Private m_EnableRuntimeMenuModifyChartXAxis As Boolean = True
    Private m_EnableRuntimeMenuModifyChartYAxis As Boolean = True
    Private m_EnableRuntimeMenuModifyChartView As Boolean = True
    Private m_EnableRuntimeMenuModifyChartLimits As Boolean = True
    Private m_EnableRuntimeMenuModifyChartLegend As Boolean = True
    Private m_EnableRuntimeMenuModifyChartHeader As Boolean = True
    Private m_EnableRuntimeMenuModifyChartMargins As Boolean = True
    Private m_EnableRuntimeMenuModifyChartWalls As Boolean = True
    Private m_EnableRuntimeMenuModifyChartMissingAppearance As Boolean = True
    Private m_EnableRuntimeMenuModifyChartDataGrid As Boolean = True
    Private m_EnableRuntimeMenuModifyChartToolbar As Boolean = True
    ''' <summary>
    ''' These two are separate from the ModifyChart Toolbar and DataGrid entries above. Each of the
    ''' four is stored under its own key and can be set independently.
    ''' </summary>
    Private m_EnableRuntimeMenuToolbar As Boolean = True
    Private m_EnableRuntimeMenuDataGrid As Boolean = True

    ''' <summary>
    ''' Freeze, UnFreeze, Zoom and the first data cursor are read in the version 5 block; the second
    ''' data cursor flag is stored only from version 7.
    ''' </summary>
    Private m_EnableRuntimeMenuFreeze As Boolean = True
    Private m_EnableRuntimeMenuUnFreeze As Boolean = True
    Private m_EnableRuntimeMenuZoom As Boolean = True
    Private m_EnableRuntimeMenuDataCursor As Boolean = True
    Private m_EnableRuntimeMenuDataCursor2 As Boolean = True

    ''' <summary>
    ''' Both help entries are read in the version 5 block along with the other menu entries.
    ''' </summary>
    Private m_EnableRuntimeMenuToolbarHelp As Boolean = True
    Private m_EnableRuntimeMenuPropertiesHelp As Boolean = True
    ''' <summary>
    ''' The save and load menu switches first appear in version 6, together with the
    ''' SaveDataButtonVisible and LoadDataButtonVisible toolbar buttons.
    ''' </summary>
    Private m_EnableRuntimeMenuSaveData As Boolean = True
    Private m_EnableRuntimeMenuLoadData As Boolean = True


    ''' <summary>
    ''' These thirteen flags choose which entries the edit button offers. They match the thirteen
    ''' ModifyChart menu flags by name, but they are stored under separate EnableEditButton keys, so
    ''' the menu and the edit button can be configured differently.
    ''' </summary>
    Private m_EnableEditButtonPens As Boolean = True
    Private m_EnableEditButtonUpdateRates As Boolean = True
    Private m_EnableEditButtonXAxis As Boolean = True
    Private m_EnableEditButtonYAxis As Boolean = True
    Private m_EnableEditButtonView As Boolean = True
    Private m_EnableEditButtonLimits As Boolean = True
    Private m_EnableEditButtonLegend As Boolean = True
    Private m_EnableEditButtonHeader As Boolean = True
    Private m_EnableEditButtonMargins As Boolean = True
    Private m_EnableEditButtonWalls As Boolean = True
    Private m_EnableEditButtonMissingAppearance As Boolean = True
    Private m_EnableEditButtonDataGrid As Boolean = True
    Private m_EnableEditButtonToolbar As Boolean = True

    ''' <summary>
    ''' The button size is written and read as its Int32 value from version 3 on. ToString prints
    ''' its member name after the position.
    ''' </summary>
    Private m_Size As ToolbarSizeTypes = ToolbarSizeTypes.Medium

    ''' <summary>
    ''' These are the button visibility flags. Every one of their setters raises PropertyChanged
    ''' with the same name, ToolbarVisible, so a listener learns only that some visibility changed
    ''' and has to re-read the flags it cares about.
    ''' </summary>
    Private m_EditButtonVisible As Boolean = True
    Private m_DataGridButtonVisible As Boolean = True

    ''' <summary>
    ''' Start and stop runtime buttons are read in the version 4 block, like most of the flags in
    ''' this group.
    ''' </summary>
    Private m_StartRuntimeButtonVisible As Boolean = True
    Private m_StopRuntimeButtonVisible As Boolean = True

    Private m_DataZoomButtonVisible As Boolean = True
    Private m_DataUnZoomButtonVisible As Boolean = True
    Private m_DataCursorButtonVisible As Boolean = True
    ''' <summary>
    ''' The second cursor button is stored only from version 7, while the first cursor button next
    ''' to it is stored from version 4.
    ''' </summary>
    Private m_DataCursor2ButtonVisible As Boolean = True

    Private m_HistoryButtonVisible As Boolean = True
    Private m_PrintButtonVisible As Boolean = True

    ''' <summary>
    ''' All seven view-mode button flags are read together in the version 4 block and written in the
    ''' same order in GetObjectData.
    ''' </summary>
    Private m_View2DButtonVisible As Boolean = True
    Private m_ViewPerspectiveButtonVisible As Boolean = True
    Private m_ViewOrthogonalButtonVisible As Boolean = True
    Private m_ViewRotateButtonVisible As Boolean = True
    Private m_ViewZoomButtonVisible As Boolean = True
    Private m_ViewMoveButtonVisible As Boolean = True
    Private m_ViewLightingButtonVisible As Boolean = True

    ''' <summary>
    ''' The close button flag is the last key read in the version 4 block.
    ''' </summary>
    Private m_CloseButtonVisible As Boolean = True

    ''' <summary>
    ''' Both flags are stored from version 6 and, unlike the version 4 button keys, their keys have
    ''' no trailing space.
    ''' </summary>
    Private m_SaveDataButtonVisible As Boolean = True
    Private m_LoadDataButtonVisible As Boolean = True

#End Region ' Properties Variables

#End Region ' Class fields
#Region "Properties"
    ''' <summary>
    ''' The setter raises PropertyChanged with ToolbarPosition rather than the property name
    ''' Position. That string is also this setting's serialization key, so a listener that filters
    ''' on property names will not see it under Position.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Position to Display Toolbar")> _
    Public Property Position() As ToolbarPositionTypes
        Get
            Return m_Position
        End Get
        Set(ByVal Value As ToolbarPositionTypes)
            ' There is no equality check, so assigning the current value raises the event again;
            ' listeners get a notification for every assignment, not only for real changes.
            m_Position = Value
            RaiseEvent PropertyChanged("ToolbarPosition")
        End Set
    End Property
    ''' <summary>
    ''' The event name here is DataViewToolbarPosition, which is also the key this value is stored
    ''' under from version 9.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Position to Display Data View Toolbar")> _
    Public Property DataViewPosition() As ToolbarPositionTypes
        Get
            Return m_DataViewPosition
        End Get
        Set(ByVal Value As ToolbarPositionTypes)
            m_DataViewPosition = Value
            RaiseEvent PropertyChanged("DataViewToolbarPosition")
        End Set
    End Property

    ''' <summary>
    ''' This raises ToolbarVisible, the same name used by the history-toolbar setters and by every
    ''' button-visibility setter, so the event alone does not say which flag changed.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Toolbar")> _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    ''' <summary>
    ''' This controls the history toolbar in history mode. When stored data is older than version 8,
    ''' the constructor copies the main toolbar's Visible value into it instead of keeping the True
    ''' default.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display History Toolbar During History Mode")> _
    Public Property HistoryToolbarVisible() As Boolean
        Get
            Return m_HistoryToolbarVisible
        End Get
        Set(ByVal Value As Boolean)
            m_HistoryToolbarVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    ''' <summary>
    ''' This is stored from version 8; older data leaves it at its False default.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display History Toolbar During Runtime")> _
    Public Property HistoryToolbarVisibleAtRuntime() As Boolean
        Get
            Return m_HistoryToolbarVisibleAtRuntime
        End Get
        Set(ByVal Value As Boolean)
            m_HistoryToolbarVisibleAtRuntime = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    ''' <summary>
    ''' This setter and the per-entry menu and edit-button setters after it raise PropertyChanged
    ''' with their own property names. Those names equal the serialization keys except that many
    ''' keys from versions 4 and 5 carry a trailing space.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenu() As Boolean
        Get
            Return m_EnableRuntimeMenu
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenu = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenu")
        End Set
    End Property
    ''' <summary>
    ''' The history menu entry is the first of the version 5 keys that the constructor reads.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display History in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuHistory() As Boolean
        Get
            Return m_EnableRuntimeMenuHistory
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuHistory = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuHistory")
        End Set
    End Property

    ''' <summary>
    ''' This group switch has its own flag and event. Changing it raises only
    ''' EnableRuntimeMenuModifyChart and leaves the sub-entry flags that follow unchanged.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChart() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChart
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChart = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChart")
        End Set
    End Property
    ''' <summary>
    ''' Pens is the first of the thirteen ModifyChart sub-entries, and each of them has a twin in
    ''' the EnableEditButton flags further down.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Pens in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartPens() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartPens
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartPens = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartPens")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Update Rates in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartUpdateRates() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartUpdateRates
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartUpdateRates = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartUpdateRates")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - X Axis in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartXAxis() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartXAxis
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartXAxis = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartXAxis")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Y Axis in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartYAxis() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartYAxis
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartYAxis = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartYAxis")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Views in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartView() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartView
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartView = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartView")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Limits in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartLimits() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartLimits
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartLimits = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartLimits")
        End Set
    End Property

    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Legend in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartLegend() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartLegend
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartLegend = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartLegend")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Header in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartHeader() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartHeader
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartHeader = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartHeader")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Margins in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartMargins() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartMargins
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartMargins = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartMargins")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Walls in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartWalls() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartWalls
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartWalls = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartWalls")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Missing Appearance in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartMissingAppearance() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartMissingAppearance
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartMissingAppearance = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartMissingAppearance")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Data Grid in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartDataGrid() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartDataGrid
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartDataGrid = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartDataGrid")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Modify Chart - Toolbar in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuModifyChartToolbar() As Boolean
        Get
            Return m_EnableRuntimeMenuModifyChartToolbar
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuModifyChartToolbar = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuModifyChartToolbar")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Toolbar in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuToolbar() As Boolean
        Get
            Return m_EnableRuntimeMenuToolbar
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuToolbar = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuToolbar")
        End Set
    End Property
    ''' <summary>
    ''' This is the top-level data grid menu entry, separate from
    ''' EnableRuntimeMenuModifyChartDataGrid above, and it is stored under a key of its own.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Grid in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuDataGrid() As Boolean
        Get
            Return m_EnableRuntimeMenuDataGrid
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuDataGrid = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuDataGrid")
        End Set
    End Property
    ''' <summary>
    ''' Freeze and UnFreeze are independent flags, so both can be on, both off, or one of each; this
    ''' class does not keep them consistent.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Freeze in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuFreeze() As Boolean
        Get
            Return m_EnableRuntimeMenuFreeze
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuFreeze = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuFreeze")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display UnFreeze in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuUnFreeze() As Boolean
        Get
            Return m_EnableRuntimeMenuUnFreeze
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuUnFreeze = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuUnFreeze")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Zoom in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuZoom() As Boolean
        Get
            Return m_EnableRuntimeMenuZoom
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuZoom = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuZoom")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Cursor in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuDataCursor() As Boolean
        Get
            Return m_EnableRuntimeMenuDataCursor
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuDataCursor = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuDataCursor")
        End Set
    End Property
    ''' <summary>
    ''' Added in version 7 along with DataCursor2ButtonVisible; data from versions 5 and 6 leaves
    ''' this at True even though it carries the first cursor's flag.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Cursor 2 in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuDataCursor2() As Boolean
        Get
            Return m_EnableRuntimeMenuDataCursor2
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuDataCursor2 = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuDataCursor2")
        End Set
    End Property

    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Toolbar Help in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuToolbarHelp() As Boolean
        Get
            Return m_EnableRuntimeMenuToolbarHelp
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuToolbarHelp = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuToolbarHelp")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Properties Help in Context Menu During Runtime with Right Mouse Click")> _
    Public Property EnableRuntimeMenuPropertiesHelp() As Boolean
        Get
            Return m_EnableRuntimeMenuPropertiesHelp
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuPropertiesHelp = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuPropertiesHelp")
        End Set
    End Property

    ''' <summary>
    ''' This menu flag and the one for load data are read in the version 6 block, next to the
    ''' matching button flags.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Save Data in Context Menu with Right Mouse Click")> _
    Public Property EnableRuntimeMenuSaveData() As Boolean
        Get
            Return m_EnableRuntimeMenuSaveData
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuSaveData = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuSaveData")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Load Data in Context Menu with Right Mouse Click")> _
    Public Property EnableRuntimeMenuLoadData() As Boolean
        Get
            Return m_EnableRuntimeMenuLoadData
        End Get
        Set(ByVal Value As Boolean)
            m_EnableRuntimeMenuLoadData = Value
            RaiseEvent PropertyChanged("EnableRuntimeMenuLoadData")
        End Set
    End Property

    ''' <summary>
    ''' The edit-button flags start here. They share version 5 with the menu entry flags, so stored
    ''' data has either all of them or none.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Pens in Edit Button selection")> _
    Public Property EnableEditButtonPens() As Boolean
        Get
            Return m_EnableEditButtonPens
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonPens = Value
            RaiseEvent PropertyChanged("EnableEditButtonPens")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Update Rates in Edit Button selection")> _
    Public Property EnableEditButtonUpdateRates() As Boolean
        Get
            Return m_EnableEditButtonUpdateRates
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonUpdateRates = Value
            RaiseEvent PropertyChanged("EnableEditButtonUpdateRates")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display X Axis in Edit Button selection")> _
    Public Property EnableEditButtonXAxis() As Boolean
        Get
            Return m_EnableEditButtonXAxis
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonXAxis = Value
            RaiseEvent PropertyChanged("EnableEditButtonXAxis")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Y Axis in Edit Button selection")> _
    Public Property EnableEditButtonYAxis() As Boolean
        Get
            Return m_EnableEditButtonYAxis
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonYAxis = Value
            RaiseEvent PropertyChanged("EnableEditButtonYAxis")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View in Edit Button selection")> _
    Public Property EnableEditButtonView() As Boolean
        Get
            Return m_EnableEditButtonView
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonView = Value
            RaiseEvent PropertyChanged("EnableEditButtonView")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Limits in Edit Button selection")> _
    Public Property EnableEditButtonLimits() As Boolean
        Get
            Return m_EnableEditButtonLimits
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonLimits = Value
            RaiseEvent PropertyChanged("EnableEditButtonLimits")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Legend in Edit Button selection")> _
    Public Property EnableEditButtonLegend() As Boolean
        Get
            Return m_EnableEditButtonLegend
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonLegend = Value
            RaiseEvent PropertyChanged("EnableEditButtonLegend")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Header in Edit Button selection")> _
    Public Property EnableEditButtonHeader() As Boolean
        Get
            Return m_EnableEditButtonHeader
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonHeader = Value
            RaiseEvent PropertyChanged("EnableEditButtonHeader")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Margins in Edit Button selection")> _
    Public Property EnableEditButtonMargins() As Boolean
        Get
            Return m_EnableEditButtonMargins
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonMargins = Value
            RaiseEvent PropertyChanged("EnableEditButtonMargins")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Walls in Edit Button selection")> _
    Public Property EnableEditButtonWalls() As Boolean
        Get
            Return m_EnableEditButtonWalls
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonWalls = Value
            RaiseEvent PropertyChanged("EnableEditButtonWalls")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Missing Appearance in Edit Button selection")> _
    Public Property EnableEditButtonMissingAppearance() As Boolean
        Get
            Return m_EnableEditButtonMissingAppearance
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonMissingAppearance = Value
            RaiseEvent PropertyChanged("EnableEditButtonMissingAppearance")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Grid in Edit Button selection")> _
    Public Property EnableEditButtonDataGrid() As Boolean
        Get
            Return m_EnableEditButtonDataGrid
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonDataGrid = Value
            RaiseEvent PropertyChanged("EnableEditButtonDataGrid")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Toolbar in Edit Button selection")> _
    Public Property EnableEditButtonToolbar() As Boolean
        Get
            Return m_EnableEditButtonToolbar
        End Get
        Set(ByVal Value As Boolean)
            m_EnableEditButtonToolbar = Value
            RaiseEvent PropertyChanged("EnableEditButtonToolbar")
        End Set
    End Property

    ''' <summary>
    ''' This raises ToolbarSize, which matches the key the size is stored under.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Size of Toolbar Buttons")> _
    Public Property Size() As ToolbarSizeTypes
        Get
            Return m_Size
        End Get
        Set(ByVal Value As ToolbarSizeTypes)
            m_Size = Value
            RaiseEvent PropertyChanged("ToolbarSize")
        End Set
    End Property
    ''' <summary>
    ''' Hiding the edit button leaves the thirteen EnableEditButton flags unchanged. Like the other
    ''' button-visibility setters, it raises ToolbarVisible rather than its own name.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Edit Button")> _
    Public Property EditButtonVisible() As Boolean
        Get
            Return m_EditButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_EditButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    ''' <summary>
    ''' The Data Grid button flag is independent of the data grid menu and edit-button entries.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Grid Button")> _
    Public Property DataGridButtonVisible() As Boolean
        Get
            Return m_DataGridButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_DataGridButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Start Runtime Button")> _
    Public Property StartRuntimeButtonVisible() As Boolean
        Get
            Return m_StartRuntimeButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_StartRuntimeButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Stop Runtime Button")> _
    Public Property StopRuntimeButtonVisible() As Boolean
        Get
            Return m_StopRuntimeButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_StopRuntimeButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Zoom Button")> _
    Public Property DataZoomButtonVisible() As Boolean
        Get
            Return m_DataZoomButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_DataZoomButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Unzoom Button")> _
    Public Property DataUnZoomButtonVisible() As Boolean
        Get
            Return m_DataUnZoomButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_DataUnZoomButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Cursor Button")> _
    Public Property DataCursorButtonVisible() As Boolean
        Get
            Return m_DataCursorButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_DataCursorButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    ''' <summary>
    ''' This flag is stored only from version 7. Older data leaves it True whatever
    ''' DataCursorButtonVisible was saved as.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Data Cursor 2 Button")> _
    Public Property DataCursor2ButtonVisible() As Boolean
        Get
            Return m_DataCursor2ButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_DataCursor2ButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display History Button")> _
    Public Property HistoryButtonVisible() As Boolean
        Get
            Return m_HistoryButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_HistoryButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property

    ''' <summary>
    ''' The print button flag is read in the version 4 block.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Print Button")> _
    Public Property PrintButtonVisible() As Boolean
        Get
            Return m_PrintButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_PrintButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property

    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View 2D Button")> _
    Public Property View2DButtonVisible() As Boolean
        Get
            Return m_View2DButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_View2DButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View Perspective Button")> _
    Public Property ViewPerspectiveButtonVisible() As Boolean
        Get
            Return m_ViewPerspectiveButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ViewPerspectiveButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View Orthogonal Button")> _
    Public Property ViewOrthogonalButtonVisible() As Boolean
        Get
            Return m_ViewOrthogonalButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ViewOrthogonalButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View Rotate Button")> _
    Public Property ViewRotateButtonVisible() As Boolean
        Get
            Return m_ViewRotateButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ViewRotateButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View Zoom Button")> _
    Public Property ViewZoomButtonVisible() As Boolean
        Get
            Return m_ViewZoomButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ViewZoomButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property

    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View Move Button")> _
    Public Property ViewMoveButtonVisible() As Boolean
        Get
            Return m_ViewMoveButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ViewMoveButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display View Lighting Button")> _
    Public Property ViewLightingButtonVisible() As Boolean
        Get
            Return m_ViewLightingButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ViewLightingButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property

    ''' <summary>
    ''' Closing is a separate button flag from Visible, which hides the whole toolbar; setting one
    ''' does not change the other.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Close Toolbar Button")> _
    Public Property CloseButtonVisible() As Boolean
        Get
            Return m_CloseButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_CloseButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Save Data Button")> _
    Public Property SaveDataButtonVisible() As Boolean
        Get
            Return m_SaveDataButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_SaveDataButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
    ''' <summary>
    ''' The load and save buttons are the last of the visibility flags and also raise
    ''' ToolbarVisible.
    ''' </summary>
    <CategoryAttribute("OPC Systems"), DescriptionAttribute("Display Load Data Button")> _
    Public Property LoadDataButtonVisible() As Boolean
        Get
            Return m_LoadDataButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            m_LoadDataButtonVisible = Value
            RaiseEvent PropertyChanged("ToolbarVisible")
        End Set
    End Property
#End Region ' Properties
#Region "Methods"
    ' This provides the description seen in PropertyGrid.
    Public Overrides Function ToString() As String
        ' If the toolbar is visible, this returns position and size separated by a space; the
        ' defaults give "Top Medium". A hidden toolbar reports Not Visible whatever its position
        ' and size are.
        If m_Visible = True Then
            ' Enum ToString prints the member name, or the bare number if the stored integer
            ' matches no defined member.
            Return m_Position.ToString + " " + m_Size.ToString
        Else
            Return "Not Visible"
        End If
    End Function
#End Region ' Methods
#Region "Constructors and Destructors"
    ''' <summary>
    ''' Every setting keeps its field default, because all values come from the initializers above.
    ''' </summary>
    Public Sub New()

    End Sub

    '------------------
    'From ISerialization
    '------------------
    ' Implement this constructor to deserialize data. It is called 
    ' on deserialization.
    Protected Sub New(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)
        ' Fields are assigned directly rather than through the properties, so loading raises no
        ' PropertyChanged events. Because GetObjectData never writes the event's handlers, a
        ' rebuilt instance starts with no listeners.
        Dim IntValue As Int32
        Dim VersionNumber As Int32

        ' The version is read first and always. If the key is missing, GetInt32 throws
        ' SerializationException and the object cannot be rebuilt. Each If below reads only the
        ' keys that data of that version or later contains. The tests are cumulative, so version 6
        ' data runs the blocks for 1 through 6 and then takes the Else branches for 8 and 9.
        VersionNumber = info.GetInt32("ChartToolbarVersionNumber")
        ' A version below 1, including 0 or a negative number, skips every read. All settings keep
        ' their defaults, and the Else branches below then set the size to Medium, history toolbar
        ' visibility to m_Visible (True) and the data view position to Top.
        If VersionNumber >= 1 Then
            IntValue = info.GetInt32("ToolbarPosition")
            ' CType does not check that the integer names a defined member, so an unexpected
            ' stored value is kept as it is.
            m_Position = CType(IntValue, ToolbarPositionTypes)
            ' m_Visible must be set before the version 8 test, because that test's fallback copies
            ' this value.
            m_Visible = info.GetBoolean("ToolbarVisible")
        End If
        If VersionNumber >= 2 Then
            m_EnableRuntimeMenu = info.GetBoolean("EnableRuntimeMenu")
        End If
        ' Size was added in version 3.
        If VersionNumber >= 3 Then
            IntValue = info.GetInt32("ToolbarSize")
            m_Size = CType(IntValue, ToolbarSizeTypes)
        Else
            ' The Else repeats the initializer's Medium, so data from before version 3 gets the
            ' same size as a new instance.
            m_Size = ToolbarSizeTypes.Medium
        End If
        ' In this block and the next, all keys except EditButtonVisible end with a space.
        ' GetBoolean looks keys up by their exact string, so the space has to appear in both this
        ' reader and GetObjectData, or the lookup throws SerializationException.
        If VersionNumber >= 4 Then
            m_EditButtonVisible = info.GetBoolean("EditButtonVisible")
            m_DataGridButtonVisible = info.GetBoolean("DataGridButtonVisible ")
            m_StartRuntimeButtonVisible = info.GetBoolean("StartRuntimeButtonVisible ")
            m_StopRuntimeButtonVisible = info.GetBoolean("StopRuntimeButtonVisible ")
            m_DataZoomButtonVisible = info.GetBoolean("DataZoomButtonVisible ")
            m_DataUnZoomButtonVisible = info.GetBoolean("DataUnZoomButtonVisible ")
            ' The second data cursor button is not part of this block, because it was added in
            ' version 7.
            m_DataCursorButtonVisible = info.GetBoolean("DataCursorButtonVisible ")
            m_HistoryButtonVisible = info.GetBoolean("HistoryButtonVisible ")
            m_PrintButtonVisible = info.GetBoolean("PrintButtonVisible ")
            m_View2DButtonVisible = info.GetBoolean("View2DButtonVisible ")
            m_ViewPerspectiveButtonVisible = info.GetBoolean("ViewPerspectiveButtonVisible ")
            m_ViewOrthogonalButtonVisible = info.GetBoolean("ViewOrthogonalButtonVisible ")
            m_ViewRotateButtonVisible = info.GetBoolean("ViewRotateButtonVisible ")
            m_ViewZoomButtonVisible = info.GetBoolean("ViewZoomButtonVisible ")
            m_ViewMoveButtonVisible = info.GetBoolean("ViewMoveButtonVisible ")
            m_ViewLightingButtonVisible = info.GetBoolean("ViewLightingButtonVisible ")
            m_CloseButtonVisible = info.GetBoolean("CloseButtonVisible ")
        End If
        ' Version 5 added the per-entry menu flags and the edit-button flags. With older data they
        ' all stay True, even when EnableRuntimeMenu itself was stored as False.
        If VersionNumber >= 5 Then
            m_EnableRuntimeMenuHistory = info.GetBoolean("EnableRuntimeMenuHistory ")
            m_EnableRuntimeMenuModifyChart = info.GetBoolean("EnableRuntimeMenuModifyChart ")
            m_EnableRuntimeMenuModifyChartPens = info.GetBoolean("EnableRuntimeMenuModifyChartPens ")
            m_EnableRuntimeMenuModifyChartUpdateRates = info.GetBoolean("EnableRuntimeMenuModifyChartUpdateRates ")
            m_EnableRuntimeMenuModifyChartXAxis = info.GetBoolean("EnableRuntimeMenuModifyChartXAxis ")
            m_EnableRuntimeMenuModifyChartYAxis = info.GetBoolean("EnableRuntimeMenuModifyChartYAxis ")
            m_EnableRuntimeMenuModifyChartView = info.GetBoolean("EnableRuntimeMenuModifyChartView ")
            m_EnableRuntimeMenuModifyChartLimits = info.GetBoolean("EnableRuntimeMenuModifyChartLimits ")
            m_EnableRuntimeMenuModifyChartLegend = info.GetBoolean("EnableRuntimeMenuModifyChartLegend ")
            m_EnableRuntimeMenuModifyChartHeader = info.GetBoolean("EnableRuntimeMenuModifyChartHeader ")
            m_EnableRuntimeMenuModifyChartMargins = info.GetBoolean("EnableRuntimeMenuModifyChartMargins ")
            m_EnableRuntimeMenuModifyChartWalls = info.GetBoolean("EnableRuntimeMenuModifyChartWalls ")
            m_EnableRuntimeMenuModifyChartMissingAppearance = info.GetBoolean("EnableRuntimeMenuModifyChartMissingAppearance ")
            m_EnableRuntimeMenuModifyChartDataGrid = info.GetBoolean("EnableRuntimeMenuModifyChartDataGrid ")
            m_EnableRuntimeMenuModifyChartToolbar = info.GetBoolean("EnableRuntimeMenuModifyChartToolbar ")
            m_EnableRuntimeMenuToolbar = info.GetBoolean("EnableRuntimeMenuToolbar ")
            m_EnableRuntimeMenuDataGrid = info.GetBoolean("EnableRuntimeMenuDataGrid ")
            m_EnableRuntimeMenuFreeze = info.GetBoolean("EnableRuntimeMenuFreeze ")
            m_EnableRuntimeMenuUnFreeze = info.GetBoolean("EnableRuntimeMenuUnFreeze ")
            m_EnableRuntimeMenuZoom = info.GetBoolean("EnableRuntimeMenuZoom ")
            ' EnableRuntimeMenuDataCursor2 is not read here; it has its own read in the version 7
            ' block.
            m_EnableRuntimeMenuDataCursor = info.GetBoolean("EnableRuntimeMenuDataCursor ")
            m_EnableRuntimeMenuToolbarHelp = info.GetBoolean("EnableRuntimeMenuToolbarHelp ")
            m_EnableRuntimeMenuPropertiesHelp = info.GetBoolean("EnableRuntimeMenuPropertiesHelp ")

            ' The edit-button flags are read in the same version 5 block, so their keys have to be
            ' present whenever the menu keys are.
            m_EnableEditButtonPens = info.GetBoolean("EnableEditButtonPens ")
            m_EnableEditButtonUpdateRates = info.GetBoolean("EnableEditButtonUpdateRates ")
            m_EnableEditButtonXAxis = info.GetBoolean("EnableEditButtonXAxis ")
            m_EnableEditButtonYAxis = info.GetBoolean("EnableEditButtonYAxis ")
            m_EnableEditButtonView = info.GetBoolean("EnableEditButtonView ")
            m_EnableEditButtonLimits = info.GetBoolean("EnableEditButtonLimits ")
            m_EnableEditButtonLegend = info.GetBoolean("EnableEditButtonLegend ")
            m_EnableEditButtonHeader = info.GetBoolean("EnableEditButtonHeader ")
            m_EnableEditButtonMargins = info.GetBoolean("EnableEditButtonMargins ")
            m_EnableEditButtonWalls = info.GetBoolean("EnableEditButtonWalls ")
            m_EnableEditButtonMissingAppearance = info.GetBoolean("EnableEditButtonMissingAppearance ")
            m_EnableEditButtonDataGrid = info.GetBoolean("EnableEditButtonDataGrid ")
            m_EnableEditButtonToolbar = info.GetBoolean("EnableEditButtonToolbar ")

        End If
        ' Version 6 keys have no trailing space, unlike those of versions 4 and 5.
        If VersionNumber >= 6 Then
            m_EnableRuntimeMenuSaveData = info.GetBoolean("EnableRuntimeMenuSaveData")
            m_EnableRuntimeMenuLoadData = info.GetBoolean("EnableRuntimeMenuLoadData")
            m_SaveDataButtonVisible = info.GetBoolean("SaveDataButtonVisible")
            m_LoadDataButtonVisible = info.GetBoolean("LoadDataButtonVisible")
        End If
        ' Version 7 adds the second data cursor as a button and as a menu entry, and both keys are
        ' read together.
        If VersionNumber >= 7 Then
            m_DataCursor2ButtonVisible = info.GetBoolean("DataCursor2ButtonVisible")
            m_EnableRuntimeMenuDataCursor2 = info.GetBoolean("EnableRuntimeMenuDataCursor2")
        End If
        ' Both history toolbar flags are read from version 8 data. Older data takes the Else
        ' branch.
        If VersionNumber >= 8 Then
            m_HistoryToolbarVisible = info.GetBoolean("HistoryToolbarVisible")
            m_HistoryToolbarVisibleAtRuntime = info.GetBoolean("HistoryToolbarVisibleAtRuntime")
        Else
            ' Example: version 7 data with ToolbarVisible False gives m_HistoryToolbarVisible
            ' False instead of its True default, while m_HistoryToolbarVisibleAtRuntime stays
            ' False.
            m_HistoryToolbarVisible = m_Visible
        End If
        If VersionNumber >= 9 Then
            ' This is read as Int32 and cast back, like ToolbarPosition. Out-of-range integers
            ' pass through unchanged here as well.
            IntValue = info.GetInt32("DataViewToolbarPosition")
            m_DataViewPosition = CType(IntValue, ToolbarPositionTypes)
        Else
            ' The Else repeats the Top default for data from before version 9.
            m_DataViewPosition = ToolbarPositionTypes.Top
        End If

    End Sub
    ' Implement this method to serialize data. The method is called 
    ' on serialization.
    Public Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext) Implements _
        ISerializable.GetObjectData
        ' Every setting is written on each call, always in the version 9 layout, whatever version
        ' the instance was loaded from. Values that came from defaults during loading are written
        ' like any other.
        Dim IntValue As Int32
        Dim VersionNumber As Int32

        ' When adding a setting, raise this number. Then add a matching "If VersionNumber >="
        ' branch in the deserializing constructor, with a fallback for older data. Without the new
        ' number, the reader cannot tell old data from new.
        VersionNumber = 9

        ' The order of the AddValue calls does not matter to the reader, which fetches each value
        ' by name. What must match is each key string and the type it was written with.
        info.AddValue("ChartToolbarVersionNumber", VersionNumber)

        ' Enums are stored as their Int32 values and cast back when read, so renumbering or
        ' reordering ToolbarPositionTypes or ToolbarSizeTypes members would change what stored
        ' integers mean.
        IntValue = CType(m_Position, Int32)
        info.AddValue("ToolbarPosition", IntValue)
        info.AddValue("ToolbarVisible", m_Visible)

        ' AddValue throws if a key is already present in the same SerializationInfo, so a new
        ' setting needs a key that is not used anywhere in this method.
        info.AddValue("EnableRuntimeMenu", m_EnableRuntimeMenu)
        IntValue = CType(m_Size, Int32)
        info.AddValue("ToolbarSize", IntValue)
        info.AddValue("EditButtonVisible", m_EditButtonVisible)
        ' The trailing space is part of the key and matches the string the constructor reads in
        ' its version 4 block.
        info.AddValue("DataGridButtonVisible ", m_DataGridButtonVisible)
        info.AddValue("StartRuntimeButtonVisible ", m_StartRuntimeButtonVisible)
        info.AddValue("StopRuntimeButtonVisible ", m_StopRuntimeButtonVisible)
        info.AddValue("DataZoomButtonVisible ", m_DataZoomButtonVisible)
        info.AddValue("DataUnZoomButtonVisible ", m_DataUnZoomButtonVisible)
        info.AddValue("DataCursorButtonVisible ", m_DataCursorButtonVisible)
        info.AddValue("HistoryButtonVisible ", m_HistoryButtonVisible)
        info.AddValue("PrintButtonVisible ", m_PrintButtonVisible)

        info.AddValue("View2DButtonVisible ", m_View2DButtonVisible)
        info.AddValue("ViewPerspectiveButtonVisible ", m_ViewPerspectiveButtonVisible)
        info.AddValue("ViewOrthogonalButtonVisible ", m_ViewOrthogonalButtonVisible)
        info.AddValue("ViewRotateButtonVisible ", m_ViewRotateButtonVisible)
        info.AddValue("ViewZoomButtonVisible ", m_ViewZoomButtonVisible)
        info.AddValue("ViewMoveButtonVisible ", m_ViewMoveButtonVisible)
        info.AddValue("ViewLightingButtonVisible ", m_ViewLightingButtonVisible)

        info.AddValue("CloseButtonVisible ", m_CloseButtonVisible)

        ' From here through EnableEditButtonToolbar, the keys belong to the version 5 block and
        ' keep the trailing space that the constructor expects.
        info.AddValue("EnableRuntimeMenuHistory ", m_EnableRuntimeMenuHistory)

        info.AddValue("EnableRuntimeMenuModifyChart ", m_EnableRuntimeMenuModifyChart)
        info.AddValue("EnableRuntimeMenuModifyChartPens ", m_EnableRuntimeMenuModifyChartPens)
        info.AddValue("EnableRuntimeMenuModifyChartUpdateRates ", m_EnableRuntimeMenuModifyChartUpdateRates)
        info.AddValue("EnableRuntimeMenuModifyChartXAxis ", m_EnableRuntimeMenuModifyChartXAxis)
        info.AddValue("EnableRuntimeMenuModifyChartYAxis ", m_EnableRuntimeMenuModifyChartYAxis)
        info.AddValue("EnableRuntimeMenuModifyChartView ", m_EnableRuntimeMenuModifyChartView)
        info.AddValue("EnableRuntimeMenuModifyChartLimits ", m_EnableRuntimeMenuModifyChartLimits)
        info.AddValue("EnableRuntimeMenuModifyChartLegend ", m_EnableRuntimeMenuModifyChartLegend)
        info.AddValue("EnableRuntimeMenuModifyChartHeader ", m_EnableRuntimeMenuModifyChartHeader)
        info.AddValue("EnableRuntimeMenuModifyChartMargins ", m_EnableRuntimeMenuModifyChartMargins)
        info.AddValue("EnableRuntimeMenuModifyChartWalls ", m_EnableRuntimeMenuModifyChartWalls)
        info.AddValue("EnableRuntimeMenuModifyChartMissingAppearance ", m_EnableRuntimeMenuModifyChartMissingAppearance)
        info.AddValue("EnableRuntimeMenuModifyChartDataGrid ", m_EnableRuntimeMenuModifyChartDataGrid)
        info.AddValue("EnableRuntimeMenuModifyChartToolbar ", m_EnableRuntimeMenuModifyChartToolbar)
        info.AddValue("EnableRuntimeMenuToolbar ", m_EnableRuntimeMenuToolbar)
        info.AddValue("EnableRuntimeMenuDataGrid ", m_EnableRuntimeMenuDataGrid)

        info.AddValue("EnableRuntimeMenuFreeze ", m_EnableRuntimeMenuFreeze)
        info.AddValue("EnableRuntimeMenuUnFreeze ", m_EnableRuntimeMenuUnFreeze)
        info.AddValue("EnableRuntimeMenuZoom ", m_EnableRuntimeMenuZoom)
        info.AddValue("EnableRuntimeMenuDataCursor ", m_EnableRuntimeMenuDataCursor)
        info.AddValue("EnableRuntimeMenuToolbarHelp ", m_EnableRuntimeMenuToolbarHelp)
        info.AddValue("EnableRuntimeMenuPropertiesHelp ", m_EnableRuntimeMenuPropertiesHelp)

        ' The thirteen edit-button flags are written under their own keys, separate from the
        ' ModifyChart menu flags above.
        info.AddValue("EnableEditButtonPens ", m_EnableEditButtonPens)
        info.AddValue("EnableEditButtonUpdateRates ", m_EnableEditButtonUpdateRates)
        info.AddValue("EnableEditButtonXAxis ", m_EnableEditButtonXAxis)
        info.AddValue("EnableEditButtonYAxis ", m_EnableEditButtonYAxis)
        info.AddValue("EnableEditButtonView ", m_EnableEditButtonView)
        info.AddValue("EnableEditButtonLimits ", m_EnableEditButtonLimits)
        info.AddValue("EnableEditButtonLegend ", m_EnableEditButtonLegend)
        info.AddValue("EnableEditButtonHeader ", m_EnableEditButtonHeader)
        info.AddValue("EnableEditButtonMargins ", m_EnableEditButtonMargins)
        info.AddValue("EnableEditButtonWalls ", m_EnableEditButtonWalls)
        info.AddValue("EnableEditButtonMissingAppearance ", m_EnableEditButtonMissingAppearance)
        info.AddValue("EnableEditButtonDataGrid ", m_EnableEditButtonDataGrid)
        info.AddValue("EnableEditButtonToolbar ", m_EnableEditButtonToolbar)

        ' Keys from here down belong to versions 6 to 9 and have no trailing space. Each must
        ' match the name in its branch of the constructor.
        info.AddValue("EnableRuntimeMenuSaveData", m_EnableRuntimeMenuSaveData)
        info.AddValue("EnableRuntimeMenuLoadData", m_EnableRuntimeMenuLoadData)
        info.AddValue("SaveDataButtonVisible", m_SaveDataButtonVisible)
        info.AddValue("LoadDataButtonVisible", m_LoadDataButtonVisible)
        ' These two form the version 7 pair and are read back together.
        info.AddValue("DataCursor2ButtonVisible", m_DataCursor2ButtonVisible)
        info.AddValue("EnableRuntimeMenuDataCursor2", m_EnableRuntimeMenuDataCursor2)
        ' Both history flags are written every time, so data saved here never needs the m_Visible
        ' fallback when it is read.
        info.AddValue("HistoryToolbarVisible", m_HistoryToolbarVisible)
        info.AddValue("HistoryToolbarVisibleAtRuntime", m_HistoryToolbarVisibleAtRuntime)
        ' This is cast to Int32 inline. The constructor reads it with GetInt32 and converts it
        ' back, as it does for ToolbarPosition and ToolbarSize.
        info.AddValue("DataViewToolbarPosition", CType(m_DataViewPosition, Int32))
    End Sub
#End Region


End Class
