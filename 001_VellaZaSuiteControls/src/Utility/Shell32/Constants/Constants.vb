' Names Win32 numeric values as enums, grouped by the message, style or API call they belong to;
' there is no executable code. Every enum is Integer-backed except AlphaFlags, which is
' Byte-backed, and none carries the Flags attribute. Some groups are single bits that can be ORed
' together. Others are ordinal codes, offsets from a base value, or combinations of other members.
' Each group must therefore be tested the way its values allow: with And for single bits, with
' equality for ordinals and multi-bit values.
Option Explicit On
Option Strict On
 
Imports System.Xml.Serialization

Namespace Utility.Win32.Constants
    ''' <summary>
    ''' Ordinal states, not bits: compare with equality, since WA_INACTIVE is 0 and can never be
    ''' found with And.
    ''' </summary>
    Public Enum ActivateState As Integer
        WA_INACTIVE = 0
        WA_ACTIVE = 1
        WA_CLICKACTIVE = 2
    End Enum


    ''' <summary>
    ''' XmlType sets the type name XmlSerializer uses for this enum.
    ''' </summary>
    <XmlType("Shell32.Constants.LayeredWindowAttributes")>
    Public Enum LayeredWindowAttributes As Integer
        LWA_ALPHA = 2
    End Enum

    ''' <summary>
    ''' Byte-backed, so a member widens to Byte without an explicit conversion under Option Strict.
    ''' </summary>
    Public Enum AlphaFlags As Byte
        AC_SRC_OVER = 0
        AC_SRC_ALPHA = 1
    End Enum


    Public Enum BackgroundMode As Integer
        [TRANSPARENT] = 1
        [OPAQUE] = 2
    End Enum


    Public Enum CallBackEventFlags As Integer

        BFFM_INITIALIZED = 1 '// For a successful initialization.
        BFFM_SELCHANGED = 2 '// For a successful selection.
        BFFM_VALIDATEFAILEDA = 3 '// For an unsuccessful selection (ANSI callback).   
        BFFM_VALIDATEFAILEDW = 4 '// For an unsuccessful selection (Unicode callback). 
        BFFM_IUNKNOWN = 5 '// COM object must be released (Unicode only).
    End Enum

    Public Enum ClassStyles As Integer
        CS_DBLCLKS = 8
        CS_SAVEBITS = 2048
        CS_DROPSHADOW = 131072  ' 0x00020000
    End Enum

    Public Enum CommonControlInitFlags As Integer
        ICC_LISTVIEW_CLASSES = 1      '// listview, header
        ICC_TREEVIEW_CLASSES = 2      '// treeview, tooltips
        ICC_BAR_CLASSES = 4      '// toolbar, statusbar, trackbar, tooltips
        ICC_TAB_CLASSES = 8      '// tab, tooltips
        ICC_UPDOWN_CLASS = 16     '// updown
        ICC_PROGRESS_CLASS = 32     '// progress
        ICC_HOTKEY_CLASS = 64     '// hotkey
        ICC_ANIMATE_CLASS = 128    '// animate
        ''' <summary>
        ''' Equals the OR of the eight flags above it, 1 + 2 + 4 + 8 + 16 + 32 + 64 + 128 = 255, so
        ''' it already includes ICC_PROGRESS_CLASS.
        ''' </summary>
        ICC_WIN95_CLASSES = 255
        ICC_DATE_CLASSES = 256
        ICC_USEREX_CLASSES = 512    '// comboex
        ICC_COOL_CLASSES = 1024  '// rebar (coolbar) control
        ICC_INTERNET_CLASSES = 2048
        ICC_PAGESCROLLER_CLASS = 4096   '// page scroller
        ICC_NATIVEFNTCTL_CLASS = 8192    '// native font control
    End Enum

    Public Enum CommonControlStyles As Integer
        ''' <summary>
        ''' Not independent bits: CCS_BOTTOM is 3 = CCS_TOP Or CCS_NOMOVEY, so a test of style And
        ''' CCS_TOP also matches CCS_BOTTOM.
        ''' </summary>
        CCS_TOP = 1
        CCS_NOMOVEY = 2
        CCS_BOTTOM = 3
        CCS_NORESIZE = 4
        CCS_NOPARENTALIGN = 8
        CCS_ADJUSTABLE = 32
        CCS_NODIVIDER = 64
        CCS_VERT = 128
        ''' <summary>
        ''' The side styles add CCS_VERT (128) to a lower value: CCS_LEFT = 129, CCS_NOMOVEX = 130
        ''' and CCS_RIGHT = 131.
        ''' </summary>
        CCS_LEFT = (CCS_VERT Or CCS_TOP)
        CCS_RIGHT = (CCS_VERT Or CCS_BOTTOM)
        CCS_NOMOVEX = (CCS_VERT Or CCS_NOMOVEY)
    End Enum

    Public Enum ComboBoxMessages As Integer
        '// from WINUSER.H
        CB_GETDROPPEDSTATE = &H157
    End Enum

    Public Enum EMFlags As Integer
        EM_SETSCROLLPOS = &H4DE
    End Enum

    Public Enum ETOConsts As Integer
        ETO_OPAQUE = 2
        ETO_CLIPPED = 4
    End Enum

    Public Enum HeaderControlNotifications As Integer
        HDN_FIRST = -300
        ''' <summary>
        ''' Codes count down from a negative base: HDN_BEGINTRACKW = -300 - 26 = -326, HDN_ENDTRACKW
        ''' = -327 and HDN_ITEMCLICKW = -322.
        ''' </summary>
        HDN_BEGINTRACKW = (HDN_FIRST - 26)
        HDN_ENDTRACKW = (HDN_FIRST - 27)
        HDN_ITEMCLICKW = (HDN_FIRST - 22)
    End Enum

    Public Enum HeaderControlHitTestFlags As Integer
        HHT_NOWHERE = &H1 'This position is not over a header item. For example, it is below the last item or to the right of the last item, depending on the alignment of the header control.
        HHT_ONHEADER = &H2
        HHT_ONDIVIDER = &H4
        HHT_ONDIVOPEN = &H8
        HHT_ABOVE = &H100
        HHT_BELOW = &H200
        HHT_TORIGHT = &H400
        HHT_TOLEFT = &H800
    End Enum

    Public Enum HeaderControlMessages As Integer
        HDM_FIRST = &H1200
        ''' <summary>
        ''' Offsets from HDM_FIRST: HDM_GETITEMW = &amp;H1200 + 11 = &amp;H120B, and HDM_HITTEST =
        ''' &amp;H1206.
        ''' </summary>
        HDM_GETITEMW = (HDM_FIRST + 11)
        HDM_GETITEMRECT = (HDM_FIRST + 7)
        HDM_HITTEST = (HDM_FIRST + 6)
        HDM_ORDERTOINDEX = (HDM_FIRST + 15)
        HDM_SETIMAGELIST = (HDM_FIRST + 8)
    End Enum

    Public Enum HeaderItemFlags As Integer
        HDI_WIDTH = &H1
        ''' <summary>
        ''' Shares the value 1 with HDI_WIDTH, so Enum.GetName and ToString may report either name
        ''' for 1.
        ''' </summary>
        HDI_HEIGHT = HDI_WIDTH
        HDI_TEXT = &H2
        HDI_FORMAT = &H4
        HDI_LPARAM = &H8
        HDI_BITMAP = &H10
        HDI_IMAGE = &H20
        HDI_DI_SETITEM = &H40
        HDI_ORDER = &H80
    End Enum

    Public Enum HotkeyModifierFlags As Integer
        MOD_ALT = &H1
        MOD_CONTROL = &H2
        MOD_SHIFT = &H4
        MOD_WIN = &H8
    End Enum

    Public Enum ListViewItemFlags As Integer
        LVIF_TEXT = 1
        LVIF_IMAGE = 2
        LVIF_PARAM = 4
        LVIF_STATE = 8
        LVIF_INDENT = 16
        LVIF_NORECOMPUTE = 2048
    End Enum

    Public Enum ListViewMessages As Integer
        LVM_FIRST = 4096
        ''' <summary>
        ''' Offsets from LVM_FIRST: LVM_GETSUBITEMRECT = 4096 + 56 = 4152, and LVM_SETGROUPINFO =
        ''' 4096 + 147 = 4243.
        ''' </summary>
        LVM_GETSUBITEMRECT = (LVM_FIRST + 56)
        LVM_GETITEMSTATE = (LVM_FIRST + 44)
        LVM_GETITEMTEXTW = (LVM_FIRST + 115)
        LVM_SETGROUPINFO = (LVM_FIRST + 147)
    End Enum

    ''' <summary>
    ''' The LVGROUP members that LVM_SETGROUPINFO sets.
    ''' </summary>
    Public Enum ListViewGroupFlags As Integer
        LVGF_FOOTER = &H2
        LVGF_STATE = &H4
        LVGF_ALIGN = &H8
        LVGF_SUBTITLE = &H100
        LVGF_TITLEIMAGE = &H1000
        LVGF_EXTENDEDIMAGE = &H2000
    End Enum

    Public Enum ListViewNotifications As Integer
        LVN_FIRST = -100
        ''' <summary>
        ''' LVN_GETDISPINFOW = -100 - 77 = -177, and LVN_SETDISPINFOA = -100 - 51 = -151.
        ''' </summary>
        LVN_GETDISPINFOW = LVN_FIRST - 77
        LVN_SETDISPINFOA = LVN_FIRST - 51
    End Enum

    Public Enum MenuCharReturnValues As Integer
        MNC_IGNORE = 0
        MNC_CLOSE = 1
        MNC_EXECUTE = 2
        MNC_SELECT = 3
    End Enum

    Public Enum MessageBoxFlags As Integer
        ''' <summary>
        ''' MB_OK is 0, so it is what remains when no other bit is set, and an And test can never
        ''' detect it.
        ''' </summary>
        MB_OK = &H0
        MB_ICONASTERISK = &H40
        ''' <summary>
        ''' Icon values are not single bits: &amp;H30 = &amp;H10 Or &amp;H20, so And with
        ''' MB_ICONERROR or MB_ICONQUESTION also matches MB_ICONEXCLAMATION. Compare icon values
        ''' with equality; some paired names, such as MB_ICONWARNING and MB_ICONEXCLAMATION, share
        ''' one value.
        ''' </summary>
        MB_ICONEXCLAMATION = &H30
        MB_ICONWARNING = &H30
        MB_ICONERROR = &H10
        MB_ICONHAND = &H10
        MB_ICONQUESTION = &H20
        MB_USERICON = &H80
    End Enum

    Public Enum MouseActivateFlags As Integer
        ''' <summary>
        ''' Ordinals from 1 to 4: compare with equality, since MA_NOACTIVATE (3) equals MA_ACTIVATE
        ''' Or MA_ACTIVATEANDEAT numerically.
        ''' </summary>
        MA_ACTIVATE = 1
        MA_ACTIVATEANDEAT = 2
        MA_NOACTIVATE = 3
        MA_NOACTIVATEANDEAT = 4
    End Enum

    Public Enum MouseHookFilters As Integer

        MSGF_DIALOGBOX = 0
        MSGF_MESSAGEBOX = 1
        MSGF_MENU = 2
        MSGF_SCROLLBAR = 5
        MSGF_NEXTWINDOW = 6
    End Enum

    Public Enum NotificationMessages As Integer
        NM_FIRST = 0
        ''' <summary>
        ''' NM_FIRST is 0, so these codes are plain negatives: NM_CUSTOMDRAW = -12 and NM_NCHITTEST
        ''' = -14.
        ''' </summary>
        NM_CUSTOMDRAW = (NM_FIRST - 12)
        NM_NCHITTEST = (NM_FIRST - 14)
    End Enum

    Public Enum PeekMessageFlags As Integer
        ''' <summary>
        ''' PM_NOREMOVE is 0, so it has the same effect as leaving out PM_REMOVE and cannot be
        ''' detected with And.
        ''' </summary>
        PM_NOREMOVE = &H0
        PM_REMOVE = &H1
        PM_NOYIELD = &H2
    End Enum

    Public Enum PlaySoundFlags As Integer
        ''' <summary>
        ''' Async is bracketed because it is a contextual keyword in Visual Basic.
        ''' </summary>
        [Async] = &H1
        Filename = &H20000
    End Enum

    Public Enum PrintFlags As Integer
        PRF_CHECKVISIBLE = &H1
        PRF_CHILDREN = &H10
        PRF_CLIENT = &H4
        PRF_ERASEBKGND = &H8
        PRF_NONCLIENT = &H2
        PRF_OWNED = &H20
    End Enum

    Public Enum RebarInfoMask As Integer
        ''' <summary>
        ''' Each mask member is a single bit from &amp;H1 to &amp;H800, so any mix of them can be
        ''' ORed into one mask.
        ''' </summary>
        RBBIM_STYLE = &H1
        RBBIM_COLORS = &H2
        RBBIM_TEXT = &H4
        RBBIM_IMAGE = &H8
        RBBIM_CHILD = &H10
        RBBIM_CHILDSIZE = &H20
        RBBIM_SIZE = &H40
        RBBIM_BACKGROUND = &H80
        RBBIM_ID = &H100
        RBBIM_IDEALSIZE = &H200
        RBBIM_LPARAM = &H400
        BBIM_HEADERSIZE = &H800
    End Enum

    Public Enum RebarNotifications As Integer
        RBN_FIRST = -831
        ''' <summary>
        ''' RBN_HEIGHTCHANGE equals RBN_FIRST itself; the rest count down from there to
        ''' RBN_CHEVRONPUSHED = -831 - 10 = -841.
        ''' </summary>
        RBN_HEIGHTCHANGE = RBN_FIRST
        RBN_GETOBJECT = (RBN_FIRST - 1)
        RBN_LAYOUTCHANGED = (RBN_FIRST - 2)
        RBN_AUTOSIZE = (RBN_FIRST - 3)
        RBN_BEGINDRAG = (RBN_FIRST - 4)
        RBN_ENDDRAG = (RBN_FIRST - 5)
        RBN_DELETINGBAND = (RBN_FIRST - 6)
        RBN_DELETEDBAND = (RBN_FIRST - 7)
        RBN_CHILDSIZE = (RBN_FIRST - 8)
        RBN_CHEVRONPUSHED = (RBN_FIRST - 10)
    End Enum

    Public Enum RebarStyles As Integer
        RBS_TOOLTIPS = &H100
        RBS_VARHEIGHT = &H200
        RBS_BANDBORDERS = &H400
        RBS_FIXEDORDER = &H800
        RBS_REGISTERDROP = &H1000
        RBS_AUTOSIZE = &H2000
        RBS_VERTICALGRIPPER = &H4000
        ''' <summary>
        ''' &amp;H8000 is a positive Integer (32768) in Visual Basic; only literals from
        ''' &amp;H80000000 up come out negative.
        ''' </summary>
        RBS_DBLCLKTOGGLE = &H8000
    End Enum

    Public Enum RebarStylesEx As Integer
        RBBS_BREAK = &H1
        RBBS_CHILDEDGE = &H4
        RBBS_FIXEDBMP = &H20
        RBBS_GRIPPERALWAYS = &H80
        RBBS_USECHEVRON = &H200
    End Enum

    Public Enum RedrawFlags As Integer

        RDW_ALLCHILDREN = &H80
        RDW_UPDATENOW = &H100
    End Enum

    Public Enum ReflectedMessages As Integer
        ''' <summary>
        ''' The members are literals rather than expressions on OCM__BASE, so changing the base does
        ''' not move them. Each is &amp;H2000 plus a lower number, such as OCM_NOTIFY = &amp;H2000 +
        ''' &amp;H4E.
        ''' </summary>
        OCM__BASE = &H2000
        OCM_COMMAND = &H2111
        OCM_CTLCOLORBTN = &H2135
        OCM_CTLCOLOREDIT = &H2133
        OCM_CTLCOLORDLG = &H2136
        OCM_CTLCOLORLISTBOX = &H2134
        OCM_CTLCOLORMSGBOX = &H2132
        OCM_CTLCOLORSCROLLBAR = &H2137
        OCM_CTLCOLORSTATIC = &H2138
        OCM_CTLCOLOR = &H2019
        OCM_DRAWITEM = &H202B
        OCM_MEASUREITEM = &H202C
        OCM_DELETEITEM = &H202D
        OCM_VKEYTOITEM = &H202E
        OCM_CHARTOITEM = &H202F
        OCM_COMPAREITEM = &H2039
        OCM_HSCROLL = &H2114
        OCM_VSCROLL = &H2115
        OCM_PARENTNOTIFY = &H2210
        OCM_NOTIFY = &H204E
    End Enum

    Public Enum SHFileOpStruct As Integer

        ''' <summary>
        ''' FO_DELETE is an operation code, 3 = &amp;H1 Or &amp;H2, while each FOF_ member is a
        ''' single bit meant to be ORed with the others.
        ''' </summary>
        FO_DELETE = &H3
        FOF_RENAMEONCOLLISION = &H8
        FOF_SILENT = &H4
        FOF_NOCONFIRMATION = &H10
        FOF_ALLOWUNDO = &H40
        FOF_NOCONFIRMMKDIR = &H200
        FOF_NOERRORUI = &H400
    End Enum

    Public Enum ScrollBarInfoFlags As Integer
        SIF_RANGE = &H1
        SIF_PAGE = &H2
        SIF_POS = &H4
        SIF_DISABLENOSCROLL = &H8
        SIF_TRACKPOS = &H10
        ''' <summary>
        ''' Equals 1 Or 2 Or 4 Or 16 = 23, which leaves out SIF_DISABLENOSCROLL (8).
        ''' </summary>
        SIF_ALL = SIF_RANGE Or SIF_PAGE Or SIF_POS Or SIF_TRACKPOS
    End Enum

    Public Enum ScrollBarTypes As Integer
        ''' <summary>
        ''' Selectors, not bits: SB_HORZ is 0 and SB_BOTH is 3, so compare with equality.
        ''' </summary>
        SB_HORZ = &H0
        SB_VERT = &H1
        SB_CTL = &H2
        SB_BOTH = &H3
    End Enum

    Public Enum ScrollWindowExFlags As Integer
        SW_SCROLLCHILDREN = &H1
        SW_INVALIDATE = &H2
        SW_ERASE = &H4
        SW_SMOOTHSCROLL = &H10
    End Enum

    Public Enum SetWindowPosZOrder As Integer
        ''' <summary>
        ''' These values are passed where a window handle is expected; HWND_TOPMOST (-1) and
        ''' HWND_NOTOPMOST (-2) are special handle values, not positions.
        ''' </summary>
        HWND_TOP = 0
        HWND_BOTTOM = 1
        HWND_TOPMOST = -1
        HWND_NOTOPMOST = -2
    End Enum

    Public Enum ShellChangeNotify As Integer
        SHCNF_IDLIST = 0 ' uFlags & SHCNF_TYPE = SHCNF_IDLIST
        SHCNE_ASSOCCHANGED = &H08000000 'A file type association has changed. SHCNF_IDLIST must be specified in the uFlags parameter. dwItem1 and dwItem2 are not used and must be NULL.
    End Enum

    Public Enum ShellExecuteFlags As Integer
        SEE_MASK_FLAG_NO_UI = &H400 'The function does not display an error message box if an error occurs. The caller is expected to handle the error because the error value is the only information returned by the function.
        ''' <summary>
        ''' Spans two bits, &amp;H8 Or &amp;H4, so test it by comparing (mask And &amp;HC) with
        ''' &amp;HC.
        ''' </summary>
        SEE_MASK_INVOKEIDLIST = &HC 'Use the IDList and ignore all other members in the structure.
        SEE_MASK_NOCLOSEPROCESS = &H40
    End Enum
End Namespace
