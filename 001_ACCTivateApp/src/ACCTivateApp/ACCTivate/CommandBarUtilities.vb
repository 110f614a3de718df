' Sets up the application's command bars from one place. It holds a table of integer command IDs,
' shared styling for toolbars and large-icon bars, keyboard shortcut text, and icon lookup from a
' single shared ImageManagerIcons set. That set lives in one shared field: Initialize fills it
' from the caller, or LoadIconset fills it by extracting an XML icon file from a zip archive and
' reading it through a PropExchange. Every image method reads that field. Initialize also records
' the two visual themes and an optional skin framework and restyles the DevExpress grid headers,
' so it should run before SetToolbarTheme and SetIconBarTheme, which read those themes. Image
' requests fall back step by step to a substitute icon, then the embedded default icon, then a
' solid colored square, so GetImage hands back a bitmap even for an unknown ID.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Runtime.InteropServices
Imports System.IO.Compression
Imports XtremeCommandBars

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Instances exist to satisfy ICmdBarUtil for callers that only hold the interface. Nearly all
''' state and helpers are Shared, so every instance and every shared caller work on the same icon
''' set, themes and skin framework.
''' </summary>
Public Class CommandBarUtilities
    Implements ACCTivateAppInterfaces.ICmdBarUtil

    ''' <summary>
    ''' The one icon set behind all lookups. Initialize always replaces it with whatever the caller
    ''' passes, including Nothing. LoadIconset fills it only while it is Nothing or holds no icons.
    ''' </summary>
    Private Shared _Icons As XtremeCommandBars.ImageManagerIcons
    ''' <summary>
    ''' Settings for the large-icon bar, applied by SetIconBarTheme. The theme constant also seeds
    ''' both theme fields until Initialize replaces them.
    ''' </summary>
    Private Const ICONBAR_VISUALTHEME As XtremeCommandBars.XTPVisualTheme = XTPVisualTheme.xtpThemeOffice2003
    Private Const ICONBAR_ENABLECUSTOMIZATION As Boolean = True
    Private Const ICONBAR_LARGEICONS As Boolean = True
    Private Const ICONBAR_SHOWTEXTBELOWICONS As Boolean = True
    Private Const ICONBAR_ICONSIZE As Integer = 24
    Private Const ICONBAR_SHOWEXPANDBUTTONALWAYS As Boolean = True

    Private Const TOOLBAR_VISUALTHEME As XtremeCommandBars.XTPVisualTheme = XTPVisualTheme.xtpThemeOffice2003
    ''' <summary>
    ''' Settings SetToolbarTheme applies: no customization, 16 pixel small icons, no gripper, and
    ''' docking flags set on each bar already in the collection.
    ''' </summary>
    Private Const TOOLBAR_ENABLECUSTOMIZATION As Boolean = False
    Private Const TOOLBAR_LARGEICONS As Boolean = False
    Private Const TOOLBAR_ICONSIZE As Integer = 16
    Private Const TOOLBAR_SHOWEXPANDBUTTONALWAYS As Boolean = False
    Private Const TOOLBAR_SHOWGRIPPER As Boolean = False
    Private Const TOOLBAR_DOCKING As XtremeCommandBars.XTPToolBarFlags = XTPToolBarFlags.xtpFlagStretched

    ''' <summary>
    ''' Command IDs double as icon keys. The integer passed to Controls.Add as a control's ID is
    ''' also what GetImage, GetIcon and ImageList look up, so a new command gets its own icon only
    ''' if the icon set holds an image under the same number.
    ''' </summary>
    Public Const ID_NONE As Integer = 0 '.IDS mitem_NONE

    'Misc master icon set navigations
    Public Const ID_SCREEN_CAPTURE As Integer = 10003
    Public Const ID_DRILLDOWN As Integer = 10004
    Public Const ID_REFRESH As Integer = 10005
    Public Const ID_LOOKUP As Integer = 10006
    Public Const ID_NOTE As Integer = 10007
    Public Const ID_MAP As Integer = 10008
    Public Const ID_COPY As Integer = 10009
    Public Const ID_DELETE As Integer = 10010
    Public Const ID_EDIT As Integer = 10011
    Public Const ID_NEW As Integer = 10012
    Public Const ID_NOTE_ADD As Integer = 10013
    Public Const ID_PRINT As Integer = 10014
    Public Const ID_SAVE As Integer = 10015
    Public Const ID_SAVEAS As Integer = 10016
    Public Const ID_CUT As Integer = 10017
    Public Const ID_UNDO As Integer = 10018
    Public Const ID_TIME_ADD As Integer = 10019
    Public Const ID_WARNING As Integer = 10020 '.IDS mitem_WARNING - Warning
    Public Const ID_ADD As Integer = 10021    '.IDS mitem_ADD
    Public Const ID_OPENFOLDER As Integer = 10022
    Public Const ID_CLOSEDFOLDER As Integer = 10023
    Public Const ID_PERMISSIONKEY As Integer = 10024
    Public Const ID_PREFERENCES As Integer = 10025
    Public Const ID_ICON_DATABASE As Integer = 10026
    Public Const ID_ICON_DBTABLE As Integer = 10027
    Public Const ID_ICON_DBVIEW As Integer = 10028
    Public Const ID_ICON_DBCOLUMN As Integer = 10029
    Public Const ID_EXPAND_ALL As Integer = 10030 '.IDS mitem_EXPAND_ALL_LEVELS - Expand All Levels
    Public Const ID_COLLAPSE_ALL As Integer = 10031 '.IDS mitem_COLLAPSE_ALL_LEVELS - Collapse All Levels
    Public Const ID_SELECT_COLUMNS As Integer = 10032
    Public Const ID_RELATED_TRANSACTION_NEW As Integer = 10033
    Public Const ID_NAVIGATE As Integer = 10034
    Public Const ID_NAVIGATE_BACK As Integer = 10035
    Public Const ID_NAVIGATE_FORWARD As Integer = 10036
    Public Const ID_ICON_GROUP As Integer = 10037
    Public Const ID_ICON_USER As Integer = 10038
    Public Const ID_CUSTOM_FIELDS As Integer = 10039       '.IDS mitem_CUSTOMFIELDS
    Public Const ID_ICON_CAMERA As Integer = 10040
    Public Const ID_ARROW_UP As Integer = 10041            'IDS_ARROW_UP
    Public Const ID_ARROW_DOWN As Integer = 10042          'IDS_ARROW_DOWN
    Public Const ID_ICON_CHECKMARK As Integer = 10043
    Public Const ID_ICON_ERROR As Integer = 10044
    Public Const ID_ICON_FORBIDDEN As Integer = 10045
    Public Const ID_ICON_HOURGLASS As Integer = 10046
    Public Const ID_FOLDER_ADD As Integer = 10047      '.IDS mitem_FOLDER_ADD
    Public Const ID_FOLDER_MOVE As Integer = 10048     '.IDS mitem_FOLDER_MOVE
    Public Const ID_FOLDER_DELETE As Integer = 10049   '.IDS mitem_FOLDER_DELETE
    Public Const ID_FIRST As Integer = 10050
    Public Const ID_LAST As Integer = 10051
    Public Const ID_PREVIOUS As Integer = 10052
    Public Const ID_NEXT As Integer = 10053
    Public Const ID_PLAY As Integer = 10054
    Public Const ID_DATABASE_DEFINITION As Integer = 10055
    Public Const ID_SAVE_GREEN As Integer = 10056
    Public Const ID_EXCEL As Integer = 10057
    Public Const ID_CLIPBOARD As Integer = 10058
    Public Const ID_PUSHPIN As Integer = 10059
    Public Const ID_PUSHPIN_IN As Integer = 10060
    Public Const ID_SORT_ASC As Integer = 10061
    Public Const ID_SORT_DESC As Integer = 10062
    Public Const ID_ARROW_UPDOWN As Integer = 10063
    Public Const ID_FILTER As Integer = 10064
    Public Const ID_GRAY_X As Integer = 10065
    Public Const ID_SELECT_ALL As Integer = 10066
    Public Const ID_DEVELOPEMENU As Integer = 10066
    Public Const ID_COLORCHANGE As Integer = 10067
    Public Const ID_SHOWALLICONS As Integer = 10068 '.IDS mitem_ICONSETSELECT_ALL_ICONS
    Public Const ID_SHOWOLDICONS As Integer = 10069 '.IDS mitem_ICONSETSELECT_SHOW_OLD_ICONS
    Public Const ID_REVERT As Integer = 10070 '.IDS mitem_ACS_REVERT
    Public Const ID_CHECK_SELECTED As Integer = 10071
    Public Const ID_UNCHECK_SELECTED As Integer = 10072
    Public Const ID_CHECK_ALL As Integer = 10073
    Public Const ID_UNCHECK_ALL As Integer = 10074
    Public Const ID_HAMBURGER_MENU As Integer = 10075
    ''' <summary>
    ''' An ID here names both a command and its icon, so a new entry in this block needs a number no
    ''' other constant uses for a different image.
    ''' </summary>
    Public Const ID_ICON_QUESTION As Integer = 10101
    Public Const ID_ICON_WARN As Integer = 10102
    Public Const ID_ICON_DOTGREEN As Integer = 10201
    Public Const ID_ICON_DOTBLUE As Integer = 10202
    Public Const ID_ICON_DOTYELLOW As Integer = 10203
    Public Const ID_ICON_DOTORANGE As Integer = 10204
    Public Const ID_ICON_DOTBLACK As Integer = 10205
    Public Const ID_ICON_DOTWHITE As Integer = 10206
    Public Const ID_ICON_DOTRED As Integer = 10207

    'DBMaint
    Public Const ID_DBMAINT_FILE As Integer = 10301
    Public Const ID_DBMAINT_ADMINLOGIN As Integer = 10302
    Public Const ID_DBMAINT_EXCEPTANDSTATS As Integer = 10303
    Public Const ID_DBMAINT_DATABASE As Integer = 10304
    Public Const ID_DBMAINT_VERIFY As Integer = 10305
    Public Const ID_DBMAINT_DBINFO As Integer = 10306
    Public Const ID_DBMAINT_SOURCES As Integer = 10307
    Public Const ID_DBMAINT_EDITOR As Integer = 10308
    Public Const ID_DBMAINT_DEALER As Integer = 10309
    Public Const ID_DBMAINT_DEALERINFO As Integer = 10310
    Public Const ID_DBMAINT_LICENSE As Integer = 10311
    Public Const ID_DBMAINT_MOBILEDEVICES As Integer = 10312
    Public Const ID_DBMAINT_DEVELOPER As Integer = 10313
    Public Const ID_DBMAINT_GUICOLOR As Integer = 10314
    Public Const ID_DBMAINT_TOGGLEMINMAX As Integer = 10315
    Public Const ID_DBMAINT_NEXTWINDOW As Integer = 10316
    Public Const ID_DBMAINT_EXCEPTIONS As Integer = 10317
    Public Const ID_DBMAINT_BACKUPRESTORE As Integer = 10318

    Public Const ID_DBEDITOR_EXPERTMODE As Integer = 10320
    Public Const ID_DBEDITOR_USEFIELDNAMES As Integer = 10321
    Public Const ID_DBEDITOR_MULTILINEQUERY As Integer = 10322
    Public Const ID_DBEDITOR_WHERECLAUSE As Integer = 10323
    Public Const ID_DBEDITOR_BLANKCOLUMN As Integer = 10324
    Public Const ID_DBEDITOR_SELECTALLOPTIONS As Integer = 10324
    Public Const ID_DBEDITOR_TABLEDEFS As Integer = 10325
    Public Const ID_DBEDITOR_TOGGLETREE As Integer = 10326
    Public Const ID_DBEDITOR_TOGGLERESULTS As Integer = 10327
    Public Const ID_DBEDITOR_EXECUTEONCLICK As Integer = 10328
    Public Const ID_DBEDITOR_TOGGLEMAXIMIZED As Integer = 10330
    Public Const ID_DBEDITOR_LOG_OPEN As Integer = 10331

    Public Const ID_REPLICATION As Integer = 10901
    Public Const ID_EDIMANAGER As Integer = 10902
    Public Const ID_DEFAULTICON As Integer = 10903
    Public Const ID_QUESTIONMARK As Integer = 10904
    Public Const ID_BUSINESSMEN As Integer = 10905
    Public Const ID_MINUS_RED As Integer = 10906
    Public Const ID_EXIT_DOOR As Integer = 10907

    'ACCTivate menubar icons
    Public Const ID_FILE As Integer = 11001
    ''' <summary>
    ''' Each menu group takes a block of a thousand: the group ID ends in 001 and its items count up
    ''' from there. For example, the file group is 11001 and its items run 11002 to 11010.
    ''' </summary>
    Public Const ID_FILE_CHANGE_COMPANY As Integer = 11002
    Public Const ID_FILE_BACKUP_COMPANY As Integer = 11003
    Public Const ID_FILE_PRINTER_SETUP As Integer = 11004
    Public Const ID_FILE_CONFIGURATION_MANAGEMENT As Integer = 11005   '.IDS mitem_FILE_CONFIGURATION_MANAGEMENT
    Public Const ID_FILE_IMPORT_DATA As Integer = 11006                '.IDS mitem_FILE_IMPORT_DATA - Import Data...
    Public Const ID_FILE_EXIT As Integer = 11007                       '.IDS mitem_FILE_EXIT - Exit
    Public Const ID_FILE_CONFIGURATION_MANAGEMENT_CLOSE As Integer = 11008                       '.IDS mitem_FILE_CONFIGURATION_MANAGEMENT_CLOSE - Close Configuration Management
    Public Const ID_FILE_ADHOC_QUERY As Integer = 11009
    Public Const ID_FILE_COMPANYCENTER As Integer = 11010

    Public Const ID_ALERTS As Integer = 12001
    Public Const ID_ALERTS_BUSINESS_ALERTS As Integer = 12002
    Public Const ID_ALERTS_DASHBOARD As Integer = 12003
    Public Const ID_ALERTS_REORDER_PROOF As Integer = 12004

    Public Const ID_ACTIVITIES As Integer = 13001
    Public Const ID_ACTIVITIES_ACTIVITY As Integer = 13002
    Public Const ID_ACTIVITIES_ACTIVITY_NEW As Integer = 13003
    Public Const ID_ACTIVITIES_ACTIVITY_REVIEW As Integer = 13004
    Public Const ID_ACTIVITIES_ACTIVITY_SCHEDULING As Integer = 13005
    Public Const ID_ACTIVITIES_ACTIVITY_BILLING_WIZARD As Integer = 13006
    Public Const ID_ACTIVITIES_REPORTS As Integer = 13007
    Public Const ID_ACTIVITIES_TRANSACTIONS As Integer = 13008

    Public Const ID_CUSTOMER As Integer = 14001
    Public Const ID_CUSTOMER_INFORMATION As Integer = 14002
    Public Const ID_CUSTOMER_INVOICE_CREDIT_MEMO As Integer = 14003
    Public Const ID_CUSTOMER_BROADCAST_EMAIL_MESSAGES As Integer = 14004
    Public Const ID_CUSTOMER_CREATE_MAILING_LIST As Integer = 14005
    Public Const ID_CUSTOMER_REPORTS As Integer = 14006
    Public Const ID_CUSTOMER_CREDIT_CARD As Integer = 14007
    Public Const ID_CUSTOMER_CONTACT_ADD As Integer = 14008
    Public Const ID_CUSTOMER_CONTACT_DELETE As Integer = 14009
    Public Const ID_CUSTOMER_CONTACT As Integer = 14010
    Public Const ID_CUSTOMER_NEW As Integer = 14011
    Public Const ID_CUSTOMER_JOB_NEW As Integer = 14012
    Public Const ID_CUSTOMER_LOCATION_ADD As Integer = 14013
    Public Const ID_CUSTOMER_LOCATION_DELETE As Integer = 14014
    Public Const ID_CUSTOMER_TRANSACTIONS As Integer = 14015
    Public Const ID_CUSTOMER_INFORMATION_NEW As Integer = 14016

    Public Const ID_INVENTORY As Integer = 15001
    Public Const ID_INVENTORY_PRODUCT As Integer = 15001
    Public Const ID_INVENTORY_CHANGE_ASSEMBLY_WORKFLOW_STATUS As Integer = 15002
    Public Const ID_INVENTORY_CHANGE_SELLING_PRICES As Integer = 15003
    Public Const ID_INVENTORY_PRICE_CODE_MAINTENANCE As Integer = 15004
    Public Const ID_INVENTORY_PRODUCT_LABELS As Integer = 15005
    Public Const ID_INVENTORY_PRINT_COUNT_SHEETS As Integer = 15006
    Public Const ID_INVENTORY_ENTER_COUNT As Integer = 15007
    Public Const ID_INVENTORY_ISSUES As Integer = 15008
    Public Const ID_INVENTORY_RECEIPTS As Integer = 15009
    Public Const ID_INVENTORY_ADJUSTMENTS As Integer = 15010
    Public Const ID_INVENTORY_TRANSFERS As Integer = 15011
    Public Const ID_INVENTORY_ASSEMBLIES As Integer = 15012
    Public Const ID_INVENTORY_BALANCE_ADJUSTMENT As Integer = 15013
    Public Const ID_INVENTORY_POST_TRANSACTIONS_TO_GL As Integer = 15014
    Public Const ID_INVENTORY_REPORTS As Integer = 15015
    Public Const ID_INVENTORY_LOT_SERIAL As Integer = 15016
    Public Const ID_INVENTORY_POST As Integer = 15017
    Public Const ID_INVENTORY_PRODUCT_ADD As Integer = 15018
    Public Const ID_INVENTORY_ASSORTMENT As Integer = 15019
    Public Const ID_INVENTORY_KIT As Integer = 15020
    Public Const ID_INVENTORY_SUBSTITUTIONS As Integer = 15021
    Public Const ID_INVENTORY_COMPONENTS As Integer = 15022
    Public Const ID_INVENTORY_LABORCHARGE As Integer = 15025
    Public Const ID_INVENTORY_SHIPPINGCHARGE As Integer = 15026
    Public Const ID_INVENTORY_OTHERCHARGE As Integer = 15027
    Public Const ID_INVENTORY_TRANSACTION_ADD As Integer = 15028
    Public Const ID_INVENTORY_TRANSACTION_DELETE As Integer = 15029
    Public Const ID_INVENTORY_TRANSACTION_ATTACH As Integer = 15030
    Public Const ID_INVENTORY_TRANSACTION_SPLIT As Integer = 15031
    Public Const ID_INVENTORY_LANDEDCOST As Integer = 15032
    Public Const ID_INVENTORY_TRACE As Integer = 15033
    Public Const ID_INVENTORY_VOID As Integer = 15034
    Public Const ID_INVENTORY_TRANSACTIONS As Integer = 15035
    Public Const ID_INVENTORY_PRODUCT_TRANSACTIONS As Integer = 15036
    Public Const ID_INVENTORY_PRODUCT_NEW As Integer = 15037
    Public Const ID_INVENTORY_LANDEDCOST_NEW As Integer = 15038
    Public Const ID_INVENTORY_ISSUES_NEW As Integer = 15039
    Public Const ID_INVENTORY_RECEIPTS_NEW As Integer = 15040
    Public Const ID_INVENTORY_ADJUSTMENTS_NEW As Integer = 15041
    Public Const ID_INVENTORY_TRANSFERS_NEW As Integer = 15042
    Public Const ID_INVENTORY_ASSEMBLIES_NEW As Integer = 15043
    Public Const ID_INVENTORY_BALANCE_ADJUSTMENT_NEW As Integer = 15044
    Public Const ID_INVENTORY_TRACE_NEW As Integer = 15045

    Public Const ID_PURCHASING As Integer = 16001
    Public Const ID_PURCHASING_ORDER as Integer  = 16002
    Public Const ID_PURCHASING_JOB_ORDER As Integer = 16003
    Public Const ID_PURCHASING_PRINT_ISSUED_PURCHASE_ORDERS As Integer = 16004
    Public Const ID_PURCHASING_DROP_SHIP_WIZARD As Integer = 16005
    Public Const ID_PURCHASING_SPECIAL_ORDER_WIZARD  As Integer = 16006
    Public Const ID_PURCHASING_INVOICE As Integer = 16007
    Public Const ID_PURCHASING_REPORTS As Integer = 16008
    Public Const ID_PURCHASING_VENDOR As Integer = 16009
    Public Const ID_PURCHASING_ORDER_NEW As Integer = 16010
    Public Const ID_PURCHASING_ORDER_DELETE As Integer = 16011
    Public Const ID_PURCHASING_TRANSACTIONS As Integer = 16012
    Public Const ID_PURCHASING_VENDOR_TRANSACTIONS As Integer = 16013
    Public Const ID_PURCHASING_APPROVAL As Integer = 16014

    Public Const ID_SALES As Integer = 17001
    Public Const ID_SALES_PRICE_CHECK As Integer = 17002
    Public Const ID_SALES_QUOTE As Integer = 17003
    Public Const ID_SALES_PRINT_QUOTES As Integer = 17004
    Public Const ID_SALES_ORDER As Integer = 17005
    Public Const ID_SALES_SERVICE_ORDER As Integer = 17006
    Public Const ID_SALES_PRINT_ORDERS As Integer = 17007
    Public Const ID_SALES_PRINT_PICK_TICKETS As Integer = 17008
    Public Const ID_SALES_PRINT_SHIPPING_LABELS As Integer = 17009
    Public Const ID_SALES_CHANGE_ORDER_WORKFLOW_STATUS As Integer = 17010
    Public Const ID_SALES_CREDIT_MEMO As Integer = 17011
    Public Const ID_SALES_PREPARE_INVOICES As Integer = 17012
    Public Const ID_SALES_PRINT_INVOICES As Integer = 17013
    Public Const ID_SALES_PRINT_CREDIT_MEMOS As Integer = 17014
    Public Const ID_SALES_POST_COST_OF_GOODS_SOLD_TO_GL As Integer = 17015
    Public Const ID_SALES_REPORTS As Integer = 17016
    Public Const ID_SALES_RELEASE_ORDER As Integer = 17017
    Public Const ID_SALES_REFRESH_PRICES As Integer = 17018
    Public Const ID_SALES_CANCEL_ORDER As Integer = 17019
    Public Const ID_SALES_ORDER_NEW As Integer = 17020
    Public Const ID_SALES_ORDER_PICK As Integer = 17021
    Public Const ID_SALES_ORDER_PACK As Integer = 17022
    Public Const ID_SALES_CREDIT_NEW As Integer = 17023
    Public Const ID_SALES_QUOTE_NEW As Integer = 17024
    Public Const ID_SALES_SERVICE_ORDER_NEW As Integer = 17025
    Public Const ID_SALES_PACKING_LIST As Integer = 17026
    Public Const ID_SALES_EMAIL_PICK_TICKETS As Integer = 17027
    Public Const ID_SALES_EMAIL_PACKING_LIST As Integer = 17028
    Public Const ID_SALES_LOT_GENERATE As Integer = 17029
    Public Const ID_SALES_SCHEDULE As Integer = 17030
    Public Const ID_SALES_SCHEDULED As Integer = 17031
    Public Const ID_SALES_PARTIALLY_BACKORDERED As Integer = 17032
    Public Const ID_SALES_BACKORDERED As Integer = 17033
    Public Const ID_SALES_RESET As Integer = 17034
    Public Const ID_SALES_SHOW_COMPLETED_LINES As Integer = 17035
    Public Const ID_SALES_TOTAL_DROPDOWN As Integer = 17036
    Public Const ID_SALES_TOTAL_HOME_CURRENCY As Integer = 17037
    Public Const ID_SALES_TOTAL_ORDERED As Integer = 17038
    Public Const ID_SALES_TOTAL_SCHEDULED As Integer = 17039
    Public Const ID_SALES_MANAGEMENT As Integer = 17040
    Public Const ID_SALES_MANAGEMENT_VIEW As Integer = 17041
    Public Const ID_SALES_MANAGEMENT_ACTION As Integer = 17042
    Public Const ID_SALES_MANAGEMENT_SELECTION As Integer = 17043
    Public Const ID_SALES_PRINT_BILL_OF_LADING As Integer = 17044
    Public Const ID_SALES_PRINT_PACKING_LIST As Integer = 17045
    Public Const ID_SALES_PRINT_QUOTE_PICK_TICKETS As Integer = 17046
    Public Const ID_SALES_PRINT_QUOTE_PACKING_LIST As Integer = 17047
    Public Const ID_SALES_PRINT_SERVICE_ORDERS As Integer = 17048
    Public Const ID_SALES_PRINT_SERVICE_PICK_TICKETS As Integer = 17049
    Public Const ID_SALES_PRINT_SERVICE_PACKING_LIST As Integer = 17050
    Public Const ID_SALES_PRINT_CREDIT As Integer = 17051
    Public Const ID_SALES_PRINT_CREDIT_PICK_TICKETS As Integer = 17052
    Public Const ID_SALES_PRINT_CREDIT_PACKING_LIST As Integer = 17053
    Public Const ID_SALES_MANAGEMENT_CONFIG As Integer = 17054
    Public Const ID_SALES_EMAIL_QUOTES As Integer = 17055
    Public Const ID_SALES_EMAIL_QUOTE_PICK_TICKETS As Integer = 17056
    Public Const ID_SALES_EMAIL_QUOTE_PACKING_LIST As Integer = 17057
    Public Const ID_SALES_EMAIL_ORDERS As Integer = 17058
    Public Const ID_SALES_EMAIL_SERVICE_ORDERS As Integer = 17059
    Public Const ID_SALES_EMAIL_SERVICE_PICK_TICKETS As Integer = 17060
    Public Const ID_SALES_EMAIL_SERVICE_PACKING_LIST As Integer = 17061
    Public Const ID_SALES_EMAIL_CREDIT As Integer = 17062
    Public Const ID_SALES_EMAIL_CREDIT_PICK_TICKETS As Integer = 17063
    Public Const ID_SALES_EMAIL_CREDIT_PACKING_LIST As Integer = 17064
    Public Const ID_SALES_MANAGEMENT_CREDIT_WARNING As Integer = 17065
    Public Const ID_SALES_MANAGEMENT_PAYMENT_WARNING As Integer = 17066
    Public Const ID_SALES_MANAGEMENT_SHIPMENT_WARNING As Integer = 17067
    Public Const ID_SALES_PICKLIST As Integer = 17068
    Public Const ID_SALES_SHIPPING_WORKSTATION_SYNC As Integer = 17069
    Public Const ID_SALES_TRANSACTIONS As Integer = 17070
    Public Const ID_SALES_QUOTE_TO_SCHEDULED As Integer = 17071
    Public Const ID_SALES_QUOTE_TO_BOOKED As Integer = 17072
    Public Const ID_SALES_EMAIL_MENU As Integer = 17073
    Public Const ID_SALES_PRINT_MENU As Integer = 17074
    Public Const ID_SALES_QUOTE_REJECT As Integer = 17075

    Public Const ID_SHIPPING As Integer = 18001
    Public Const ID_SHIPPING_PREPARE_SHIPMENTS As Integer = 18002
    Public Const ID_SHIPPING_PACKAGE_SHIPMENTS As Integer = 18003
    Public Const ID_SHIPPING_PRINT_EXPORT_SHIPMENTS As Integer = 18004
    Public Const ID_SHIPPING_REPORTS As Integer = 18005
    Public Const ID_SHIPPING_TRACK As Integer = 18006
    Public Const ID_SHIPPING_ICON_PACKAGECHECKED As Integer = 18007
    Public Const ID_SHIPPING_ICON_PACKAGEUNCHECKED As Integer = 18008
    Public Const ID_SHIPPING_AUTOPACKAGE As Integer = 18009

    Public Const ID_JOB As Integer = 19001
    Public Const ID_JOB_INFORMATION As Integer = 19002
    Public Const ID_JOB_VENDOR_INFORMATION As Integer = 19003
    Public Const ID_JOB_EMPLOYEE As Integer = 19004
    Public Const ID_JOB_LABOR_ENTRY As Integer = 19005
    Public Const ID_JOB_VENDOR_INVOICE_ENTRY As Integer = 19006
    Public Const ID_JOB_INDIRECT_COST_ALLOCATIONS_ADJUSTMENTS As Integer = 19007
    Public Const ID_JOB_MATERIAL_ISSUE_FROM_INVENTORY As Integer = 19008
    Public Const ID_JOB_POST_TRANSACTIONS_TO_GL As Integer = 19009
    Public Const ID_JOB_PAY_SUBCONTRACT_RETENTION As Integer = 19010
    Public Const ID_JOB_EXPORT_PAYROLL_ENTRIES As Integer = 19011
    Public Const ID_JOB_REPORTS As Integer = 19012
    Public Const ID_JOB_LABOR As Integer = 19013
    Public Const ID_JOB_MATERIAL As Integer = 19014
    Public Const ID_JOB_SUBCONTRACT As Integer = 19015
    Public Const ID_JOB_OTHER As Integer = 19016
    Public Const ID_JOB_BILLING As Integer = 19017
    Public Const ID_JOB_ADD_TRANSACTION As Integer = 19018
    Public Const ID_JOB_ADD_LINE As Integer = 19019
    Public Const ID_JOB_POST_TRANSACTION As Integer = 19020
    Public Const ID_JOB_BOOKCLOSED As Integer = 19021
    Public Const ID_JOB_BOOKOPEN As Integer = 19022
    Public Const ID_JOB_CLOSEDFOLDER_RED As Integer = 19023
    Public Const ID_JOB_OPENFOLDER_RED As Integer = 19024
    Public Const ID_JOB_LABOR_RED As Integer = 19025
    Public Const ID_JOB_MATERIAL_RED As Integer = 19026
    Public Const ID_JOB_SUBCONTRACT_RED As Integer = 19027
    Public Const ID_JOB_OTHER_RED As Integer = 19028
    Public Const ID_JOB_BILLING_RED As Integer = 19029

    Public Const ID_WEBORDERS As Integer = 20001
    Public Const ID_WEBORDERS_IMPORT_SALES_ORDERS As Integer = 20002
    Public Const ID_WEBORDERS_EXPORT_CUSTOMER_LIST As Integer = 20003
    Public Const ID_WEBORDERS_EXPORT_PRODUCT_LIST As Integer = 20004
    Public Const ID_WEBORDERS_ICON_REQUIRED As Integer = 20005
    Public Const ID_WEBORDERS_ICON_KEY As Integer = 20006
    Public Const ID_WEBORDERS_SYNC As Integer = 20007
    Public Const ID_WEBORDERS_XPATH As Integer = 20008

    Public Const ID_ACCOUNTING As Integer = 21001
    Public Const ID_ACCOUNTING_START_VELVATRA As Integer = 21002
    Public Const ID_ACCOUNTING_START_QUICKBOOKS As Integer = 21003
    Public Const ID_ACCOUNTING_SYNCHRONIZE As Integer = 21004
    Public Const ID_ACCOUNTING_CONFIGURE_MERCHANT_SERVICE_CONNECTION As Integer = 21005
    Public Const ID_ACCOUNTING_MANAGE_MERCHANT_SERVICE As Integer = 21006
    Public Const ID_ACCOUNTING_TRANSACTION_DATE As Integer = 21007

    Public Const ID_HELP As Integer = 22001
    Public Const ID_HELP_HELP As Integer = 22002
    Public Const ID_HELP_CALCULATOR As Integer = 22003
    Public Const ID_HELP_SUPPORT_ON_THE_WEB As Integer = 22004
    Public Const ID_HELP_REQUEST_SUPPORT As Integer = 22005
    Public Const ID_HELP_REMOTE_SUPPORT As Integer = 22006
    Public Const ID_HELP_EMAIL_ACCTIVATE_LOG_FILE As Integer = 22007
    Public Const ID_HELP_PRODUCT_INFORMATION As Integer = 22008
    Public Const ID_HELP_CONTACT_SALES As Integer = 22009
    Public Const ID_HELP_DEALER As Integer = 22010
    Public Const ID_HELP_DEALER_WEBSITE As Integer = 22011
    Public Const ID_HELP_DEALER_EMAIL As Integer = 22012
    Public Const ID_HELP_REGISTER_ACCTIVATE As Integer = 22013
    Public Const ID_HELP_VIEW_CURRENT_USERS As Integer = 22014
    Public Const ID_HELP_ABOUT As Integer = 22015
    Public Const ID_HELP_USAGE_METRICS As Integer = 22016
    Public Const ID_HELP_TOUR As Integer = 22017

    Public Const ID_EMAIL As Integer = 23001
    Public Const ID_EMAIL_FORWARD As Integer = 23002
    Public Const ID_EMAIL_REPLY As Integer = 23003
    Public Const ID_EMAIL_REPLY_ALL As Integer = 23004
    Public Const ID_EMAIL_ATTACHMENT As Integer = 23005
    Public Const ID_EMAIL_SEND As Integer = 23006
    Public Const ID_EMAIL_MESSAGE_TEMPLATE As Integer = 23007
    Public Const ID_EMAIL_PRIORITY_HIGH As Integer = 23008
    Public Const ID_EMAIL_PRIORITY_LOW As Integer = 23009
    Public Const ID_EMAIL_INSERT_TEMPLATE As Integer = 23010
    Public Const ID_EMAIL_INSERT_FIELD As Integer = 23011
    Public Const ID_EMAIL_REPLACE_TEMPLATE As Integer = 23012

    Public Const ID_REPORT As Integer = 24001
    Public Const ID_REPORT_ADD As Integer = 24002
    Public Const ID_REPORT_EXPORT As Integer = 24003
    Public Const ID_REPORT_IMPORT As Integer = 24004
    Public Const ID_REPORT_MOVING As Integer = 24005
    Public Const ID_REPORT_DELETE As Integer = 24006
    Public Const ID_REPORT_MOVE As Integer = 24007
    Public Const ID_REPORT_LIST As Integer = 24008

    Public Const ID_WINDOW As Integer = 25001
    Public Const ID_WINDOW_TILE_HORIZONTALLY As Integer = 25002
    Public Const ID_WINDOW_TILE_VERTICALLY As Integer = 25003
    Public Const ID_WINDOW_CASCADE As Integer = 25004

    Public Const ID_EDI As Integer = 26001
    Public Const ID_EDI_MANAGER As Integer = 26002

    ''' <summary>
    ''' Two bases 100 apart, leaving room for 100 values from 40000 before the next base begins.
    ''' </summary>
    Public Const ID_ACTIVITIES_STATUSCODE_BASE As Integer = 40000
    Public Const ID_ACTIVITIES_PRIORITYCODE_BASE As Integer = 40100

    Public Const ID_JOBTREE As Integer = 50001
    Public Const ID_JOBTREE_ADD_PHASE As Integer = 50002
    Public Const ID_JOBTREE_COPY_PHASE As Integer = 50003
    Public Const ID_JOBTREE_REMOVE_PHASE As Integer = 50004
    Public Const ID_JOBTREE_ADD_LABOR_BUDGET As Integer = 50005
    Public Const ID_JOBTREE_ADD_MATERIAL_BUDGET As Integer = 50006
    Public Const ID_JOBTREE_ADD_SUBCONTRACT_BUDGET As Integer = 50007
    Public Const ID_JOBTREE_ADD_OTHER_COSTS_BUDGET As Integer = 50008
    Public Const ID_JOBTREE_ADD_BILLING_AMOUNT As Integer = 50009

    Public Const ID_ACTIVITIES_RELATED_ADD As Integer = 51001
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOMER As Integer = 51002
    Public Const ID_ACTIVITIES_RELATED_ADD_LOCATION As Integer = 51003
    Public Const ID_ACTIVITIES_RELATED_ADD_SALES_ORDER As Integer = 51004
    Public Const ID_ACTIVITIES_RELATED_ADD_CREDIT_MEMO As Integer = 51005
    Public Const ID_ACTIVITIES_RELATED_ADD_SALES_QUOTE As Integer = 51006
    Public Const ID_ACTIVITIES_RELATED_ADD_PRODUCT As Integer = 51007
    Public Const ID_ACTIVITIES_RELATED_ADD_INVENTORY As Integer = 51008
    Public Const ID_ACTIVITIES_RELATED_ADD_ADJUSTMENT As Integer = 51009
    Public Const ID_ACTIVITIES_RELATED_ADD_RECEIPT As Integer = 51010
    Public Const ID_ACTIVITIES_RELATED_ADD_TRANSFER As Integer = 51011
    Public Const ID_ACTIVITIES_RELATED_ADD_ISSUE As Integer = 51012
    Public Const ID_ACTIVITIES_RELATED_ADD_ASSEMBLY As Integer = 51013
    Public Const ID_ACTIVITIES_RELATED_ADD_VENDOR As Integer = 51014
    Public Const ID_ACTIVITIES_RELATED_ADD_PURCHASE_ORDER As Integer = 51015
    Public Const ID_ACTIVITIES_RELATED_ADD_JOB As Integer = 51016
    Public Const ID_ACTIVITIES_RELATED_ADD_OTHER_CONTACT As Integer = 51017
    Public Const ID_ACTIVITIES_RELATED_ADD_BUSINESS_ACTIVITY As Integer = 51018
    Public Const ID_ACTIVITIES_SCHEDULING_STATUS_CHANGE As Integer = 51019
    Public Const ID_ACTIVITIES_RELATED_ADD_LOT_SERIAL As Integer = 51020
    Public Const ID_ACTIVITIES_RELATED_ADD_TRACE As Integer = 51021
    Public Const ID_ACTIVITIES_RELATED_ADD_PICKLIST As Integer = 51022

    Public Const ID_ACTIVITIES_OTHERCONTACT_POPUP As Integer = 51100
    Public Const ID_ACTIVITIES_OTHERCONTACT_CONVERT As Integer = 51101

    ''' <summary>
    ''' ID_ACTIVITIES_RELATED_ADD_CUSTOM plus n gives the nth custom entry for n from 1 to 20. For
    ''' example, 51900 + 7 = 51907, the value of the _07 constant.
    ''' </summary>
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM As Integer = 51900
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_01 As Integer = 51901
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_02 As Integer = 51902
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_03 As Integer = 51903
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_04 As Integer = 51904
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_05 As Integer = 51905
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_06 As Integer = 51906
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_07 As Integer = 51907
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_08 As Integer = 51908
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_09 As Integer = 51909
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_10 As Integer = 51910
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_11 As Integer = 51911
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_12 As Integer = 51912
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_13 As Integer = 51913
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_14 As Integer = 51914
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_15 As Integer = 51915
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_16 As Integer = 51916
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_17 As Integer = 51917
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_18 As Integer = 51918
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_19 As Integer = 51919
    Public Const ID_ACTIVITIES_RELATED_ADD_CUSTOM_20 As Integer = 51920


    ' The db actions import view analysis data cell tree, is a treelist.
    Public Const ID_IMPORTDATACELLTREE As Integer = 52001
    Public Const ID_IMPORTDATACELLTREE_CUT As Integer = 52002
    Public Const ID_IMPORTDATACELLTREE_COPY As Integer = 52003
    Public Const ID_IMPORTDATACELLTREE_PASTE As Integer = 52004
    Public Const ID_IMPORTDATACELLTREE_FIND_NEXT As Integer = 52005
    Public Const ID_IMPORTDATACELLTREE_ADVANCED_TRANSFORMATION As Integer = 52006

    ' The db action import view column tree, is a treelist.
    Public Const ID_IMPORTDATACOLUMNTREE As Integer = 53001
    Public Const ID_IMPORTDATACOLUMNTREE_RENAME_COLUMN As Integer = 53002
    Public Const ID_IMPORTDATACOLUMNTREE_ADD_COLUMN As Integer = 53003
    Public Const ID_IMPORTDATACOLUMNTREE_FIND As Integer = 53004
    Public Const ID_IMPORTDATACOLUMNTREE_REPLACE As Integer = 53005
    Public Const ID_IMPORTDATACOLUMNTREE_ADVANCED_TRANSFORMATION As Integer = 53006

    ' The db action import view destination map tree, is a treelist.
    Public Const ID_IMPORTDATADESTINATIONMAPTREE As Integer = 54001
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_REMOVE_FIELD_MAPPING As Integer = 54002
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_REMOVE_ALL_FIELD_MAPPING As Integer = 54003
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_CONSTANT As Integer = 54004
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_CONVERSION As Integer = 54005

    ' The Shared Grid tree, is a treelist.
    Public Const ID_GRIDTREE As Integer = 55001
    Public Const ID_GRIDTREE_COPY As Integer = 55002
    Public Const ID_GRIDTREE_PRINT_GRID As Integer = 55003
    Public Const ID_GRIDTREE_RESTORE_SETTINGS As Integer = 55004
    Public Const ID_GRIDTREE_SEND_TO_EXCEL As Integer = 55005
    Public Const ID_GRIDTREE_CHECK_SELECTED As Integer = 55006
    Public Const ID_GRIDTREE_UNCHECK_SELECTED As Integer = 55007

    'Statusbar icons
    Public Const ID_STATUSBAR As Integer = 56001 'tlb_STATUS_BAR
    Public Const ID_STATUSBAR_COMPANY As Integer = 56002
    Public Const ID_STATUSBAR_USER As Integer = 56003
    Public Const ID_STATUSBAR_DATE As Integer = 56004
    Public Const ID_STATUSBAR_GDI As Integer = 56005
    Public Const ID_STATUSBAR_SHIPPING_WORKSTATION As Integer = 56006
    ' Ids for the text of the status bar (normally for checking keys are pressed)
    Public Const ID_INDICATOR_CAPS As Integer = 59137 ' (0xE851)
    Public Const ID_INDICATOR_NUM As Integer = 59138  ' (0xE852)
    Public Const ID_INDICATOR_SCRL As Integer = 59139 ' (0xE853)

    'Dashboard icons - reserved ID's from 60000 to 61000
    Public Const ID_DASHBOARD_POPUP As Integer = 60000
    Public Const ID_DASHBOARD_POPUP_RENAME As Integer = 60001
    Public Const ID_DASHBOARD_POPUP_CHANGE_REPORT As Integer = 60002
    Public Const ID_DASHBOARD_REVERT As Integer = 60003
    Public Const ID_DASHBOARD_WINDOWPOP As Integer = 60005
    Public Const ID_DASHBOARD_AUTOREFRESH As Integer = 60006
    Public Const ID_DASHBOARD_POPUP_CHANGE_REPORT_PARAMETERS As Integer = 60007
    Public Const ID_DASHBOARD_POPUP_REFRESH As Integer = 60008

    'Attachments - reserved ID's from 61000 to 62000
    Public Const ID_ATTACHMENTS As Integer = 61000
    Public Const ID_ATTACHMENTS_ATTACH As Integer = 61001
    Public Const ID_ATTACHMENTS_VIEW As Integer = 61002

    'Document Management - reserved ID's from 62000 to 63000
    Public Const ID_DOCUMENT_MANAGEMENT As Integer = 62000
    Public Const ID_DOCUMENT_MANAGEMENT_ADD_BAR As Integer = 62001
    Public Const ID_DOCUMENT_MANAGEMENT_ADD_BUTTON As Integer = 62002

    ''' <summary>
    ''' Modifier flags for KeyBindings.Add and BindingText. They are distinct bits, so combinations
    ''' are sums, e.g. FCONTROL + FSHIFT = 12.
    ''' </summary>
    Public Const FSHIFT As Integer = 4 'xtpControlKeyShift
    Public Const FCONTROL As Integer = 8 'xtpControlKeyControl
    Public Const FALT As Integer = 16 'xtpControlKeyAlt

    ''' <summary>
    ''' Lazily created defaults: m_DefaultIcon comes from the embedded resource on first use and
    ''' m_DefaultPic from the first DefaultPic call. Both are then kept for the life of the process.
    ''' </summary>
    Private Shared m_DefaultIcon As System.Drawing.Icon
    Private Shared m_DefaultPic As stdole.StdPicture

    ''' <summary>
    ''' Stays Nothing unless Initialize receives a Framework object. HasSkinFramework and
    ''' SkinFramework expose it.
    ''' </summary>
    Private Shared m_SkinFramework As XtremeSkinFramework.SkinFramework = Nothing

    ' -- Globals to keep track of startup themes
    Private Shared m_ToolBarTheme As XtremeCommandBars.XTPVisualTheme = ICONBAR_VISUALTHEME
    ''' <summary>
    ''' Theme values written by Initialize and read by SetToolbarTheme and SetIconBarTheme. Until
    ''' Initialize runs, both hold the icon bar's default theme.
    ''' </summary>
    Private Shared m_IconBarTheme As XtremeCommandBars.XTPVisualTheme = ICONBAR_VISUALTHEME

    ''' <summary>
    ''' Holds no state of its own; all setup happens in Initialize.
    ''' </summary>
    Public Sub New()
        'Nothing to do
    End Sub

    ''' <summary>
    ''' Sets process-wide state from the host: the two themes, the skin framework, the button face
    ''' color and the icon set. It then restyles the grid headers of the default DevExpress skin.
    ''' Both the normal path and the exception path return True, so the result does not report a
    ''' skin failure; the exception only goes to DebugPrint.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function Initialize(ToolBarTheme As Integer, IconBarTheme As Integer, ButtonFaceVB6 As System.Drawing.Color, Optional ByVal Framework As Object = Nothing, Optional ByVal IconSet As XtremeCommandBars.ImageManagerIcons = Nothing) As Boolean Implements ICmdBarUtil.Initialize
        ' The integers are cast straight to XTPVisualTheme, so callers pass the enum's numeric
        ' values.
        m_ToolBarTheme = CType(ToolBarTheme, XtremeCommandBars.XTPVisualTheme)
        m_IconBarTheme = CType(IconBarTheme, XtremeCommandBars.XTPVisualTheme)
        ' A Framework of another type makes TryCast store Nothing, which clears any framework set
        ' by an earlier call. Passing Nothing leaves the earlier one in place.
        If Framework IsNot Nothing Then m_SkinFramework = TryCast(Framework, XtremeSkinFramework.SkinFramework)

        ' Runs before the header skin is built, because SetSkinElement takes its default colors
        ' from the same color class.
        AcctivateColors.ButtonFaceFromVB6(ButtonFaceVB6)

        Try
            'Grab from interface
            _Icons = IconSet

            'Load Grid Header Skin With Standard Colors.
            Dim nSkin As DevExpress.Skins.Skin = DevExpress.Skins.GridSkins.GetSkin(DevExpress.LookAndFeel.UserLookAndFeel.Default)
            ' Left, middle and right header elements all get the same flat colors and border.
            SetSkinElement(nSkin, DevExpress.Skins.GridSkins.SkinHeaderLeft)
            SetSkinElement(nSkin, DevExpress.Skins.GridSkins.SkinHeader)
            SetSkinElement(nSkin, DevExpress.Skins.GridSkins.SkinHeaderRight)
            ' The header elements were changed in place on the shared default skin. Forcing the
            ' look-and-feel change notification lets existing controls pick up the new elements.
            DevExpress.LookAndFeel.LookAndFeelHelper.ForceDefaultLookAndFeelChanged()

        Catch ex As System.Exception
            ex.StackTrace.DebugPrint
            Return True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Flattens one skin element: removes its image, sets a one pixel bottom and right border, and
    ''' sets a single back color. Omitted colors arrive as the default Color value, which the
    ''' Nothing checks replace with the shared control color and the DevExpress border color.
    ''' </summary>
    Private Sub SetSkinElement(Skin As DevExpress.Skins.Skin, Element As String, Optional BackColor As System.Drawing.Color = Nothing, Optional BorderColor As System.Drawing.Color = Nothing)
        If BackColor = Nothing Then BackColor = AcctivateColors.Control
        If BorderColor = Nothing Then BorderColor = AcctivateColors.DevExpressBorder
        With Skin(Element)
            ' Clearing the element's image leaves the colors set below to draw the element.
            .SetActualImage(Nothing)

            'Border
            .Border.All = BorderColor
            .Border.Thin.Bottom = 1
            .Border.Thin.Right = 1

            'Color
            .Color.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
            .Color.BackColor = BackColor
            ' BackColor2 is cleared so no second gradient color is set, only BackColor.
            .Color.BackColor2 = System.Drawing.Color.Empty
        End With
    End Sub

    ''' <summary>
    ''' Returns the same shared set seen through the markup library's type. TryCast yields Nothing
    ''' when the object is not also of that type, so callers must check for Nothing.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function MarkupIcons() As XtremeMarkup.ImageManagerIcons
        'Ultra dangerous, but, the interfaces make all of the XTP Suite Library types unavailable.
        Return TryCast(_Icons, XtremeMarkup.ImageManagerIcons)
    End Function

    ''' <summary>
    ''' Typed access to the shared set. It is Nothing until Initialize or LoadIconset supplies one.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function Icons() As XtremeCommandBars.ImageManagerIcons
        Return _Icons
    End Function


    ''' <summary>
    ''' Same object as Icons, returned as Object for callers that cannot reference the XTP types.
    ''' </summary>
    <CLSCompliant(False)> Public Function ImageManagerIcons() As Object
        Return _Icons
    End Function

    ''' <summary>
    ''' Object-typed twin of MarkupIcons, used by the interface member below.
    ''' </summary>
    <CLSCompliant(False)> Public Function ImageMarkupIcons() As Object
        Return TryCast(_Icons, XtremeMarkup.ImageManagerIcons)
    End Function

    ''' <summary>
    ''' Explicit interface member that forwards to ImageMarkupIcons, so interface callers also get
    ''' Nothing when the set lacks the markup type.
    ''' </summary>
    Private Function ICmdBarUtil_MarkupIcons() As Object Implements ICmdBarUtil.MarkupIcons
        Return Me.ImageMarkupIcons
    End Function

#Region " CommandBar Utilities "

    ''' <summary>
    ''' Adds one control and sets its group separator, description, style, tooltip and shortcut.
    ''' When KeyBindingKey is non-zero, the key is registered on KeyBindings under the control's ID,
    ''' so pressing it fires the same command; KeyBindings must then be supplied. Example: ID_SAVE
    ''' with ToolTipText Save, KeyBindingKey 83 and KeyBindingShift FCONTROL. This registers Ctrl
    ''' with 83 for 10015, sets ShortcutText to (Ctrl+S), and makes the tooltip Save (Ctrl+S).
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function AddControlToCommandBar(Controls As XtremeCommandBars.CommandBarControls, ControlType As XtremeCommandBars.XTPControlType, ID As Integer, Optional Caption As String = "", Optional BeginGroup As Boolean = False, Optional DescriptionText As String = "", Optional ButtonStyle As XtremeCommandBars.XTPButtonStyle = XTPButtonStyle.xtpButtonAutomatic, Optional ByVal ToolTipText As String = "", Optional ByVal KeyBindings As XtremeCommandBars.KeyBindings = Nothing, Optional ByVal KeyBindingKey As Integer = 0, Optional ByVal KeyBindingShift As Integer = 0, Optional ByVal KeyBindingText As String = "", Optional ByVal InsertBefore As Object = Nothing) As XtremeCommandBars.CommandBarControl

        Dim instCommandBarControl As XtremeCommandBars.CommandBarControl

        instCommandBarControl = Controls.Add(ControlType, ID, Caption, InsertBefore)
        instCommandBarControl.BeginGroup = BeginGroup
        instCommandBarControl.DescriptionText = DescriptionText
        instCommandBarControl.Style = ButtonStyle
        If ToolTipText <> "" Then instCommandBarControl.TooltipText = ToolTipText
        ' Caller-supplied shortcut text is shown as given and, being non-empty, is not regenerated
        ' below.
        If Len(KeyBindingText) > 0 Then instCommandBarControl.ShortcutText = KeyBindingText

        If KeyBindingKey <> 0 Then
            KeyBindings.Add(KeyBindingShift, KeyBindingKey, ID)
            If KeyBindingText = "" Then
                ' Generated text already includes parentheses. It becomes ShortcutText only when
                ' nothing set a shortcut text before.
                KeyBindingText = BindingText(KeyBindingKey, KeyBindingShift, True)
                If instCommandBarControl.ShortcutText = "" Then instCommandBarControl.ShortcutText = KeyBindingText
            End If
        End If

        ' Runs for every control, appending a space and the current shortcut text, supplied or
        ' generated, to the tooltip.
        instCommandBarControl.TooltipText = instCommandBarControl.TooltipText & " " & KeyBindingText
        Return instCommandBarControl 'returns commandbarcontrol instance
    End Function

    ''' <summary>
    ''' Styles a toolbar host: shared icons, the toolbar theme from Initialize, 16 pixel small
    ''' icons, Windows-default keyboard cues, and no gripper plus stretched docking on each bar.
    ''' Only bars already in the collection get the per-bar settings, so call it after the bars are
    ''' added.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Sub SetToolbarTheme(CommandBars As AxXtremeCommandBars.AxCommandBars)
        Dim cmdbar As XtremeCommandBars.CommandBar
        ' Assigns the shared set, which may be Nothing, so controls can find their images by
        ' command ID.
        CommandBars.Icons = Icons()

        CommandBars.EnableCustomization(TOOLBAR_ENABLECUSTOMIZATION)
        CommandBars.VisualTheme = m_ToolBarTheme

        With CommandBars.Options
            .SetIconSize(False, TOOLBAR_ICONSIZE, TOOLBAR_ICONSIZE)
            .ShowExpandButtonAlways = TOOLBAR_SHOWEXPANDBUTTONALWAYS
            .KeyboardCuesShow = XTPKeyboardCuesShow.xtpKeyboardCuesShowWindowsDefault
            .KeyboardCuesUse = XTPKeyboardCuesUse.xtpKeyboardCuesUseWindowsDefault
        End With

        ' The collection is indexed from 1 through Count here.
        For x As Integer = 1 To CommandBars.Count
            cmdbar = CommandBars.Item(x)
            cmdbar.ShowGripper = TOOLBAR_SHOWGRIPPER
            cmdbar.EnableDocking(TOOLBAR_DOCKING)
        Next
    End Sub

    ''' <summary>
    ''' Icon-bar counterpart of SetToolbarTheme: 24 pixel large icons with captions beneath,
    ''' Windows-default keyboard cues, the icon bar theme from Initialize, and user customization
    ''' switched on. Unlike the toolbar version, it sets nothing on individual bars.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Sub SetIconBarTheme(CommandBars As AxXtremeCommandBars.AxCommandBars)
        CommandBars.Icons = Icons()

        With CommandBars.Options
            ' The True argument sets the large-icon size, which LargeIcons below then switches on.
            ' The toolbar version passes False for the small size.
            .SetIconSize(True, ICONBAR_ICONSIZE, ICONBAR_ICONSIZE)
            .LargeIcons = ICONBAR_LARGEICONS
            .ShowTextBelowIcons = ICONBAR_SHOWTEXTBELOWICONS
            .ShowExpandButtonAlways = ICONBAR_SHOWEXPANDBUTTONALWAYS
            .KeyboardCuesShow = XTPKeyboardCuesShow.xtpKeyboardCuesShowWindowsDefault
            .KeyboardCuesUse = XTPKeyboardCuesUse.xtpKeyboardCuesUseWindowsDefault
        End With

        CommandBars.VisualTheme = m_IconBarTheme
        CommandBars.EnableCustomization(ICONBAR_ENABLECUSTOMIZATION)
    End Sub

    ''' <summary>
    ''' True only after Initialize received a Framework that casts to SkinFramework.
    ''' </summary>
    Public Shared Function HasSkinFramework() As Boolean
        Return m_SkinFramework IsNot Nothing
    End Function

    ''' <summary>
    ''' Nothing unless HasSkinFramework returns True.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function SkinFramework() As XtremeSkinFramework.SkinFramework
        Return m_SkinFramework
    End Function

    ''' <summary>
    ''' Builds shortcut text from a key code and modifier flags. Chr turns the key code into its
    ''' character, so 83 with FCONTROL gives Ctrl+S, or (Ctrl+S) with IncludeParentheses. Only Ctrl,
    ''' Shift, and Ctrl plus Shift are matched. Any other flag value, including 0 or anything
    ''' containing FALT, leaves the text empty, which becomes () when parentheses are requested.
    ''' </summary>
    Public Shared Function BindingText(KeyBindingKey As Integer, Optional KeyBindingShift As Integer = 0, Optional IncludeParentheses As Boolean = False) As String
        Dim strText As String = ""

        Select Case KeyBindingShift
            Case FCONTROL + FSHIFT
                strText = "Ctrl+Shift+" & Chr(KeyBindingKey)
            Case FCONTROL
                strText = "Ctrl+" & Chr(KeyBindingKey)
            Case FSHIFT
                strText = "Shift+" & Chr(KeyBindingKey)
        End Select

        If IncludeParentheses Then strText = "(" + strText + ")"

        Return strText
    End Function

#End Region

#Region " Image Manager Icons "

    ''' <summary>
    ''' Returns a bitmap for a command ID at Width by Width pixels. The COM picture from
    ''' GetStdPicture is wrapped as an Icon, checked, and copied with ToBitmap. A missing icon set,
    ''' an empty handle, a zero width or any exception ends in DefaultImage, so the caller gets an
    ''' image whether or not the ID is in the set.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function GetImage(ID As Integer, Optional ByVal Width As Integer = 16, Optional State As XTPImageState = XTPImageState.xtpImageNormal) As Image

        ' Checked here as well as in GetStdPicture. An unloaded set then goes straight to the
        ' default image at the requested width, instead of through the cached 16 pixel default
        ' picture.
        If _Icons Is Nothing Then Return DefaultImage(Width)
        Dim i As Image = Nothing

        Try
            Dim std As stdole.StdPicture = GetStdPicture(ID, Width, State)
            ' FromHandle wraps the picture's handle without taking ownership, so disposing the
            ' wrapper leaves the handle to the picture. ToBitmap makes a copy that outlives both.
            Using ico As System.Drawing.Icon = System.Drawing.Icon.FromHandle(New IntPtr(std.Handle))
                If ico Is Nothing Then
                    ErrorLog.MsgLog("CommandBarUtilities.GetImage failed for ID:{0}, Width:{1}, Msg:{2}.".FormatWith(ID, Width, "ico Is Nothing"))
                    i = DefaultImage(Width)
                ElseIf ico.Handle.Equals(IntPtr.Zero) Then
                    ErrorLog.MsgLog("CommandBarUtilities.GetImage failed for ID:{0}, Width:{1}, Msg:{2}.".FormatWith(ID, Width, "ico.Handle = IntPtr.Zero"))
                    i = DefaultImage(Width)
                ElseIf ico.Width = 0 Then
                    ErrorLog.MsgLog("CommandBarUtilities.GetImage failed for ID:{0}, Width:{1}, Msg:{2}.".FormatWith(ID, Width, "ico.Width = 0"))
                    i = DefaultImage(Width)
                Else
                    i = ico.ToBitmap
                End If
            End Using
            ' The cached default picture is shared by every caller, so it is kept. Any other
            ' picture was created for this call and is released here.
            If std IsNot m_DefaultPic Then Marshal.ReleaseComObject(std)
        Catch ex As Exception
            ' Exceptions are logged with the ID and width, then fall through to the default image
            ' below.
            ErrorLog.MsgLog("CommandBarUtilities.GetImage failed for ID:{0}, Width:{1}, Msg:{2}.".FormatWith(ID, Width, ex.Message))
        End Try

        If i Is Nothing Then i = DefaultImage(Width)

        Return i
    End Function

    ''' <summary>
    ''' The icon for ID from the loaded set, or Nothing when no set is loaded or it has no icon for ID.
    ''' </summary>
    <CLSCompliant(False)> Public Shared Function GetIcon(ID As Integer, Optional ByVal Width As Integer = 16, Optional State As XTPImageState = XTPImageState.xtpImageNormal) As System.Drawing.Icon
        ' Unlike GetImage, none of GetStdPicture's substitute stages apply here.
        Dim mico As XtremeCommandBars.ImageManagerIcon = ImageManagerIcon(ID, Width)
        If mico Is Nothing Then Return Nothing
        ' Width picks the size variant in the set, and State picks which XTPImageState image is
        ' produced from it.
        Dim std As stdole.StdPicture = CType(mico.CreatePicture(State), stdole.StdPicture)
        ' The handle wrapper is cloned, so the returned Icon is a separate object from the one
        ' FromHandle made.
        Return CType(System.Drawing.Icon.FromHandle(New IntPtr(std.Handle)).Clone(), System.Drawing.Icon)
    End Function

    ''' <summary>
    ''' Looks up one icon size in the shared set. Any exception from the set is swallowed and
    ''' reported as Nothing, which each caller treats as a missing icon.
    ''' </summary>
    <CLSCompliant(False)> Private Shared Function ImageManagerIcon(ID As Integer, Optional ByVal Width As Integer = 16) As XtremeCommandBars.ImageManagerIcon
        If _Icons Is Nothing Then Return Nothing

        Dim mico As XtremeCommandBars.ImageManagerIcon = Nothing

        Try 'for Temporary errors.
            mico = _Icons.GetImage(ID, Width)
        Catch ex As Exception
        End Try

        Return mico
    End Function

    ''' <summary>
    ''' Finds a COM picture for an ID in stages and logs the stage number as Try. Stage 1: no icon
    ''' set. Stage 2: the ID is missing, so ID 10000 is tried at the same width. Stage 3: that is
    ''' also missing, so the default icon is added under the requested ID and looked up again. Stage
    ''' 4: still nothing. Stages 1 and 4 return the cached default picture; the others return a new
    ''' picture, which GetImage releases.
    ''' </summary>
    <CLSCompliant(False)> Private Shared Function GetStdPicture(ID As Integer, Optional ByVal Width As Integer = 16, Optional State As XTPImageState = XTPImageState.xtpImageNormal) As stdole.StdPicture
        If _Icons Is Nothing Then
            ErrorLog.MsgLog("CommandBarUtilities.GetStdPicture failed for ID:{0}, Try:{1}".FormatWith(ID, 1))
            Return DefaultPic(16) 'Small default
        End If

        Dim mico As XtremeCommandBars.ImageManagerIcon
        mico = ImageManagerIcon(ID, Width)
        If mico Is Nothing Then
            ErrorLog.MsgLog("CommandBarUtilities.GetStdPicture failed for ID:{0}, Try:{1}".FormatWith(ID, 2))
            mico = ImageManagerIcon(ID:=10000, Width:=Width) 'FullSTOP default
        End If
        If mico Is Nothing Then
            ErrorLog.MsgLog("CommandBarUtilities.GetStdPicture failed for ID:{0}, Try:{1}".FormatWith(ID, 3))
            ' The default is added under the requested ID itself, so later lookups of the same ID
            ' can find it directly.
            _Icons.AddIcon(DefaultIcon.Handle.ToInt32(), ID)
            mico = ImageManagerIcon(ID, Width)
        End If

        If mico Is Nothing Then
            ErrorLog.MsgLog("CommandBarUtilities.GetStdPicture failed for ID:{0}, Try:{1}".FormatWith(ID, 4))
            ' DefaultPic is built once at the width of its first call; the 16 here matters only on
            ' that first call.
            Return DefaultPic(16) 'Small default
        End If

        ' CreatePicture produces a new picture in the requested state.
        Return CType(mico.CreatePicture(State), stdole.StdPicture)
    End Function

    ''' <summary>
    ''' Last-resort image: a solid square of Width by Width pixels in AcctivateBlue.
    ''' </summary>
    Private Shared Function BlankImage(Width As Integer) As Image
        ' The caller owns the returned bitmap; only the Graphics and brush are disposed here.
        Dim i As Image = New Bitmap(Width, Width)
        Using g As System.Drawing.Graphics = Graphics.FromImage(i)
            Using br As SolidBrush = New SolidBrush(AcctivateColors.AcctivateBlue)
                g.FillRectangle(br, 0, 0, Width, Width)
            End Using
        End Using
        Return i
    End Function

    Private Shared Function DefaultIcon() As System.Drawing.Icon
        ' Loaded from the embedded resource on first use and then reused.
        If m_DefaultIcon Is Nothing Then m_DefaultIcon = My.Resources.Acctivate
        Return m_DefaultIcon
    End Function

    ''' <summary>
    ''' Scales the default icon to Width by Width; for example, Width 24 gives a 24 by 24 bitmap.
    ''' </summary>
    Private Shared Function DefaultImage(Width As Integer) As Image
        Dim i As Image = Nothing
        Try
            Using b As Bitmap = DefaultIcon.ToBitmap
                ' The new Bitmap is a scaled copy, so the source can be disposed on leaving the
                ' Using while the copy is returned.
                Return New Bitmap(b, Width, Width)
            End Using
        Catch ex As Exception
        End Try
        ' Reached only when the conversion above throws. The variable is still Nothing then, so
        ' the solid square is used.
        If i Is Nothing Then i = BlankImage(Width)
        Return i
    End Function

    ''' <summary>
    ''' Builds the fallback COM picture once. The Width of that first call fixes its size, and later
    ''' calls return the same object whatever Width they pass, which is why GetImage never releases
    ''' it.
    ''' </summary>
    Private Shared Function DefaultPic(Optional Width As Integer = 16) As stdole.StdPicture
        If m_DefaultPic Is Nothing Then
            Dim imgToPic As ImageToPic = New ImageToPic
            ' ImageToPic exists only to reach the picture converter that AxHost exposes to
            ' subclasses.
            m_DefaultPic = imgToPic.StdPictureFromImage(DefaultImage(Width))
        End If
        Return m_DefaultPic
    End Function

    ''' <summary>
    ''' Builds a WinForms ImageList keyed by each ID as text; for example, ID 10005 is stored under
    ''' the key 10005. Each image comes from GetImage at its default 16 pixels, matching the
    ''' ImageList's default 16 by 16 size, so unknown IDs still get the default image.
    ''' </summary>
    Public Shared Function ImageList(ByVal RequestedIcons() As Integer) As System.Windows.Forms.ImageList
        Dim nImgList As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList
        For Each i As Integer In RequestedIcons
            Dim nImage As System.Drawing.Image = GetImage(i)
            If nImage IsNot Nothing Then nImgList.Images.Add(i.ToString, nImage)
        Next
        Return nImgList
    End Function

    ''' <summary>
    ''' Loads the shared icon set from disk unless a set with icons is already present. The
    ''' preferred source is a .bin zip archive beside the executable; its XML entry is copied to the
    ''' temp folder and read from there. Otherwise an XML file beside the executable is read in
    ''' place. Returns True only when the set ends up holding at least one icon.
    ''' </summary>
    Public Shared Function LoadIconset() As Boolean
        ' A set with zero icons counts as not loaded, so the load is attempted again.
        If _Icons IsNot Nothing AndAlso _Icons.Count > 0 Then Return True 'Already Set

        'Load Icons XML here (binary from runtime folder)
        Dim appPath As String = System.Windows.Forms.Application.StartupPath

        'Overrides for Dev Environment
        If Common.RunningInIDE() Then
            ' This path is four levels above the startup folder. It is used only when the archive
            ' exists there; otherwise IDE runs keep the startup folder.
            Dim devFolder As String = appPath.ConcatThis("\..\..\..\..\")
            If System.IO.File.Exists(System.IO.Path.Combine(devFolder, "JaltalorIcons.bin")) Then appPath = devFolder
        End If

        Dim tempPath As String = System.IO.Path.GetTempPath
        Dim iconSetPath As String = System.IO.Path.Combine(appPath, "JaltalorIcons.bin")
        Dim iconSetXMLPath As String = System.IO.Path.Combine(tempPath, "JaltalorIcons.xml")

        ' A leftover extract from an earlier run is removed first, so it cannot be loaded when
        ' neither source exists now.
        If System.IO.File.Exists(iconSetXMLPath) Then System.IO.File.Delete(iconSetXMLPath)

        If System.IO.File.Exists(iconSetPath) Then
            ' The .bin file is a zip archive that must contain an entry named AcctivateIcons.xml;
            ' that entry is written to the temp folder before loading.
            Using zf As ZipArchive = ZipFile.Open(iconSetPath, ZipArchiveMode.Read)
                ' The entry must match this name exactly within the archive.
                Dim e As ZipArchiveEntry = zf.GetEntry("JaltalorIcons.xml")

                ' The entry's bytes are copied in full through ReadAllBytes and written to the
                ' temp path.
                Using sr As System.IO.BinaryReader = New System.IO.BinaryReader(e.Open)
                    System.IO.File.WriteAllBytes(iconSetXMLPath, ReadAllBytes(sr))
                End Using
            End Using

        ElseIf System.IO.File.Exists(System.IO.Path.Combine(appPath, "JaltalorIcons.xml")) Then
            iconSetXMLPath = System.IO.Path.Combine(appPath, "JaltalorIcons.xml")
        End If

        ' Only a warning: execution carries on to the load step, and the function returns False
        ' unless that step fills the set.
        If Not System.IO.File.Exists(iconSetXMLPath) Then MessageBox.Show("Could not find Jaltalor icon file.")

        'Load IconSet
        Dim objGlobalSettings As XtremeSuiteControls.SuiteControlsGlobalSettingsClass = New XtremeSuiteControls.SuiteControlsGlobalSettingsClass()
        Dim objPx As XtremeSuiteControls.PropExchange = objGlobalSettings.CreatePropExchange()
        ' True creates the exchange for loading rather than storing.
        objPx.CreateAsXML(True, "JaltalorIcons")

        ' When loading fails, the shared field keeps its earlier value.
        If objPx.LoadFromFile(iconSetXMLPath) Then
            objGlobalSettings.Icons.DoPropExchange(objPx)
            ' The reference itself is stored, so later changes through the shared set, such as
            ' stage 3 of GetStdPicture, act on the global settings' Icons object.
            _Icons = CType(objGlobalSettings.Icons, XtremeCommandBars.ImageManagerIcons)
        End If

        'Delete XML after work done
        If System.IO.File.Exists(iconSetXMLPath) And iconSetXMLPath.StartsWithThis(tempPath, True) Then System.IO.File.Delete(iconSetXMLPath)

        ' Checks the icon count as well as the reference, so a load that produced no icons returns
        ' False.
        Return _Icons IsNot Nothing AndAlso _Icons.Count > 0
    End Function

    ''' <summary>
    ''' Reads a stream to its end and returns every byte. New Byte(bufferSize) declares an upper
    ''' bound, so the buffer holds 4097 bytes. A 10000 byte entry could, for example, be read as
    ''' 4097, 4097 and 1806 bytes, then a 0 ends the loop.
    ''' </summary>
    Public Shared Function ReadAllBytes(ByVal reader As System.IO.BinaryReader) As Byte()
        Const bufferSize = 4096
        Using ms = New System.IO.MemoryStream()
            Dim buffer = New Byte(bufferSize) {}
            Dim count As Integer = 0
            Do
                ' Read may return fewer bytes than requested. Only count bytes are written, so
                ' bytes left over from an earlier read are never copied.
                count = reader.Read(buffer, 0, buffer.Length)
                If count > 0 Then ms.Write(buffer, 0, count)
            Loop While (count <> 0)
            Return ms.ToArray()
        End Using
    End Function


    ''' <summary>
    ''' Subclass of AxHost used only as a converter. GetIPictureDispFromPicture is protected on
    ''' AxHost, so a derived class is needed to call it. The class ID string is what the base
    ''' constructor requires; nothing here creates or shows the control.
    ''' </summary>
    Public Class ImageToPic : Inherits System.Windows.Forms.AxHost
        Friend Sub New()
            MyBase.New("{63109182-966B-4e3c-A8B2-8BC4A88D221C}")
        End Sub ' New

        Friend Function StdPictureFromImage(ByVal img As Image) As stdole.StdPicture
            ' Converts the WinForms image into a COM picture that DefaultPic can cache and hand to
            ' the command bar code.
            Return DirectCast(System.Windows.Forms.AxHost.GetIPictureDispFromPicture(img), stdole.StdPicture)
        End Function ' StdPictureFromImage
    End Class
#End Region

End Class
End Namespace
