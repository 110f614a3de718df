' Maps each toolbar, menu, popup and status-bar image to a fixed Integer ID and turns those IDs
' into images and icons. The constants are grouped by area, mostly in blocks of a thousand (File
' from 11001, Alerts from 12001, and so on), and one of them is passed as ImageID to the shared
' methods at the end. Icon_Image is the main entry point. Depending on a shared flag, it either
' asks CommandBarUtilities for a bitmap directly or goes through Icon_Get, which keeps a shared
' per-ID cache of icons and hands back a resized copy on each request. ImageList builds a Windows
' Forms ImageList keyed by ID text from Icon_Image, and Icon_FromFile loads a loose .ico file from
' a folder.
Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Every member is Shared, so the class is used without an instance. A constant's value is exactly
''' what the lookup methods below receive, so renumbering one changes which image that name
''' produces.
''' </summary>
Public Class Icons
    ''' <summary>
    ''' Zero lies outside every numbered block in this class; the lowest other value is 10003.
    ''' </summary>
    Public Const ID_NONE As Integer = 0
    ''' <summary>
    ''' The shared general images run consecutively from 10003 to 10072. No constant here uses 10001
    ''' or 10002.
    ''' </summary>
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
    Public Const ID_SAVEAS As Integer = 10016 'ID (index) is 15, so Image ID is 16
    Public Const ID_CUT As Integer = 10017
    Public Const ID_UNDO As Integer = 10018
    Public Const ID_TIME_ADD As Integer = 10019
    Public Const ID_WARNING As Integer = 10020
    Public Const ID_ADD As Integer = 10021
    Public Const ID_OPENFOLDER As Integer = 10022 'ID (index) is 21, so Image ID is 22
    Public Const ID_CLOSEDFOLDER As Integer = 10023 'ID (index) is 22, so Image ID is 23
    Public Const ID_PERMISSIONKEY As Integer = 10024
    Public Const ID_PREFERENCES As Integer = 10025
    Public Const ID_ICON_DATABASE As Integer = 10026
    Public Const ID_ICON_DBTABLE As Integer = 10027
    Public Const ID_ICON_DBVIEW As Integer = 10028
    Public Const ID_ICON_DBCOLUMN As Integer = 10029
    Public Const ID_EXPAND_ALL As Integer = 10030
    Public Const ID_COLLAPSE_ALL As Integer = 10031
    Public Const ID_SELECT_COLUMNS As Integer = 10032
    Public Const ID_RELATED_TRANSACTION_NEW As Integer = 10033
    Public Const ID_NAVIGATE As Integer = 10034
    Public Const ID_NAVIGATE_BACK As Integer = 10035
    Public Const ID_NAVIGATE_FORWARD As Integer = 10036
    Public Const ID_ICON_GROUP As Integer = 10037
    Public Const ID_ICON_USER As Integer = 10038
    Public Const ID_CUSTOM_FIELDS As Integer = 10039
    Public Const ID_ICON_CAMERA As Integer = 10040
    Public Const ID_ARROW_UP As Integer = 10041
    Public Const ID_ARROW_DOWN As Integer = 10042
    Public Const ID_ICON_CHECKMARK As Integer = 10043
    Public Const ID_ICON_ERROR As Integer = 10044
    Public Const ID_ICON_FORBIDDEN As Integer = 10045
    Public Const ID_ICON_HOURGLASS As Integer = 10046
    Public Const ID_FOLDER_ADD As Integer = 10047
    Public Const ID_FOLDER_MOVE As Integer = 10048
    Public Const ID_FOLDER_DELETE As Integer = 10049
    Public Const ID_FIRST As Integer = 10050
    Public Const ID_LAST As Integer = 10051
    Public Const ID_PREVIOUS As Integer = 10052
    Public Const ID_NEXT As Integer = 10053
    Public Const ID_PLAY As Integer = 10054
    Public Const ID_DATABASE_DEFINITION As Integer = 10055
    Public Const ID_SAVE_GREEN As Integer = 10056 'ID (index) is 55, so Image ID is 56
    Public Const ID_EXCEL As Integer = 10057 'ID (index) is 56, so Image ID is 57
    Public Const ID_CLIPBOARD As Integer = 10058 'ID (index) is 57, so Image ID is 58
    Public Const ID_PUSHPIN As Integer = 10059 'ID (index) is 58, so Image ID is 59
    Public Const ID_PUSHPIN_IN As Integer = 10060 'ID (index) is 59, so Image ID is 60
    Public Const ID_SORT_ASC As Integer = 10061 'ID (index) is 60, so Image ID is 61
    Public Const ID_SORT_DESC As Integer = 10062 'ID (index) is 61, so Image ID is 62
    Public Const ID_ARROW_UPDOWN As Integer = 10063 'ID (index) is 62, so Image ID is 63
    Public Const ID_FILTER As Integer = 10064 'ID (index) is 63, so Image ID is 64
    Public Const ID_GRAY_X As Integer = 10065 'ID (index) is 64, so Image ID is 65
    Public Const ID_SELECT_ALL As Integer = 10066 'ID (index) is 65, so Image ID is 66
    ''' <summary>
    ''' Has the same value as ID_SELECT_ALL, 10066. Both names therefore fetch the same image, share
    ''' one entry in the Icon_Get cache, and get the same key "10066" in ImageList.
    ''' </summary>
    Public Const ID_DEVELOPEMENU As Integer = 10066
    Public Const ID_COLORCHANGE As Integer = 10067
    Public Const ID_SHOWALLICONS As Integer = 10068
    Public Const ID_SHOWOLDICONS As Integer = 10069
    Public Const ID_REVERT As Integer = 10070
    Public Const ID_CHECK_SELECTED As Integer = 10071
    Public Const ID_UNCHECK_SELECTED As Integer = 10072

    ''' <summary>
    ''' Values jump from 10072 to 10101 here, so new shared images appended after 10072 stay clear
    ''' of this question/warning pair as long as they stop at 10100.
    ''' </summary>
    Public Const ID_ICON_QUESTION As Integer = 10101
    Public Const ID_ICON_WARN As Integer = 10102

    ''' <summary>
    ''' The coloured dot images have their own sub-block, 10201 to 10207, one value per colour.
    ''' </summary>
    Public Const ID_ICON_DOTGREEN As Integer = 10201
    Public Const ID_ICON_DOTBLUE As Integer = 10202
    Public Const ID_ICON_DOTYELLOW As Integer = 10203
    Public Const ID_ICON_DOTORANGE As Integer = 10204
    Public Const ID_ICON_DOTBLACK As Integer = 10205
    Public Const ID_ICON_DOTWHITE As Integer = 10206
    Public Const ID_ICON_DOTRED As Integer = 10207

    ''' <summary>
    ''' Database maintenance images use 10301 to 10309. The database editor options below start a
    ''' separate run at 10320.
    ''' </summary>
    Public Const ID_DBMAINT_ADMINLOGIN As Integer = 10301
    Public Const ID_DBMAINT_EXCEPTIONS As Integer = 10302
    Public Const ID_DBMAINT_BACKUPRESTORE As Integer = 10303
    Public Const ID_DBMAINT_VERIFY As Integer = 10304
    Public Const ID_DBMAINT_DBINFO As Integer = 10305
    Public Const ID_DBMAINT_SOURCES As Integer = 10306
    Public Const ID_DBMAINT_EDITOR As Integer = 10307
    Public Const ID_DBMAINT_DEALERINFO As Integer = 10308
    Public Const ID_DBMAINT_MOBILEDEVICES As Integer = 10309

    Public Const ID_DBEDITOR_EXPERTMODE As Integer = 10320
    Public Const ID_DBEDITOR_USEFIELDNAMES As Integer = 10321
    Public Const ID_DBEDITOR_MULTILINEQUERY As Integer = 10322
    Public Const ID_DBEDITOR_WHERECLAUSE As Integer = 10323
    Public Const ID_DBEDITOR_BLANKCOLUMN As Integer = 10324
    ''' <summary>
    ''' Shares 10324 with ID_DBEDITOR_BLANKCOLUMN. The two names cannot be told apart by value,
    ''' whether in a Select Case, as a cache key, or as an ImageList key.
    ''' </summary>
    Public Const ID_DBEDITOR_SELECTALLOPTIONS As Integer = 10324
    Public Const ID_DBEDITOR_TABLEDEFS As Integer = 10325
    Public Const ID_DBEDITOR_TOGGLETREE As Integer = 10326
    Public Const ID_DBEDITOR_TOGGLERESULTS As Integer = 10327
    Public Const ID_DBEDITOR_EXECUTEONCLICK As Integer = 10328
    ''' <summary>
    ''' 10329 is not assigned, so this entry is 10330 rather than following 10328 directly.
    ''' </summary>
    Public Const ID_DBEDITOR_TOGGLEMAXIMIZED As Integer = 10330
    Public Const ID_DBEDITOR_LOG_OPEN As Integer = 10331

    ''' <summary>
    ''' Miscellaneous images occupy 10901 to 10907, well above the database editor run.
    ''' </summary>
    Public Const ID_REPLICATION As Integer = 10901
    Public Const ID_EDIMANAGER As Integer = 10902
    Public Const ID_DEFAULTICON As Integer = 10903
    Public Const ID_QUESTIONMARK As Integer = 10904
    Public Const ID_BUSINESSMEN As Integer = 10905
    Public Const ID_MINUS_RED As Integer = 10906
    Public Const ID_EXIT_DOOR As Integer = 10907 'Missing Icon.  Don't want to use question mark.

#Region "File Menu"
    ''' <summary>
    ''' In most menu regions from here on, the x001 value stands for the menu itself and its items
    ''' count up from x002. For example, File is 11001 and its items run from 11002 to 11009.
    ''' </summary>
    Public Const ID_FILE As Integer = 11001
    Public Const ID_FILE_CHANGE_COMPANY As Integer = 11002
    Public Const ID_FILE_BACKUP_COMPANY As Integer = 11003
    Public Const ID_FILE_PRINTER_SETUP As Integer = 11004
    Public Const ID_FILE_CONFIGURATION_MANAGEMENT As Integer = 11005
    Public Const ID_FILE_IMPORT_DATA As Integer = 11006
    Public Const ID_FILE_EXIT As Integer = 11007
    Public Const ID_FILE_CONFIGURATION_MANAGEMENT_CLOSE As Integer = 11008
    Public Const ID_FILE_ADHOC_QUERY As Integer = 11009

#End Region

#Region "Alerts Menu"
    Public Const ID_ALERTS As Integer = 12001
    Public Const ID_ALERTS_BUSINESS_ALERTS As Integer = 12002
    Public Const ID_ALERTS_DASHBOARD As Integer = 12003
    Public Const ID_ALERTS_REORDER_PROOF As Integer = 12004
#End Region

#Region "Activities Menu"
    ''' <summary>
    ''' The Activities block has only six items, 13002 to 13007, after the menu's own 13001.
    ''' </summary>
    Public Const ID_ACTIVITIES As Integer = 13001

    Public Const ID_ACTIVITIES_ACTIVITY As Integer = 13002
    Public Const ID_ACTIVITIES_ACTIVITY_NEW As Integer = 13003
    Public Const ID_ACTIVITIES_ACTIVITY_REVIEW As Integer = 13004
    Public Const ID_ACTIVITIES_ACTIVITY_SCHEDULING As Integer = 13005
    Public Const ID_ACTIVITIES_ACTIVITY_BILLING_WIZARD As Integer = 13006
    Public Const ID_ACTIVITIES_REPORTS As Integer = 13007
#End Region

#Region "Customer Menu"
    ''' <summary>
    ''' Customer items run from 14002 to 14014 with no gaps.
    ''' </summary>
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
#End Region

#Region "Inventory Menu"
    Public Const ID_INVENTORY As Integer = 15001
    ''' <summary>
    ''' Unlike the other menus, the first Inventory item shares 15001 with ID_INVENTORY itself. The
    ''' next item is therefore 15002, not 15003.
    ''' </summary>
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
    ''' <summary>
    ''' 15023 and 15024 are unassigned; the charge entries start at 15025.
    ''' </summary>
    Public Const ID_INVENTORY_LABORCHARGE As Integer = 15025
    Public Const ID_INVENTORY_SHIPPINGCHARGE As Integer = 15026
    Public Const ID_INVENTORY_OTHERCHARGE As Integer = 15027
    Public Const ID_INVENTORY_TRANSACTION_ADD As Integer = 15028
    Public Const ID_INVENTORY_TRANSACTION_DELETE As Integer = 15029
    Public Const ID_INVENTORY_TRANSACTION_ATTACH As Integer = 15030
    Public Const ID_INVENTORY_TRANSACTION_SPLIT As Integer = 15031
    Public Const ID_INVENTORY_LANDEDCOST As Integer = 15032
    Public Const ID_INVENTORY_TRACE As Integer = 15033
#End Region

#Region "Purchasing Menu"
    ''' <summary>
    ''' Purchasing items run from 16002 to 16011 with no gaps.
    ''' </summary>
    Public Const ID_PURCHASING As Integer = 16001
    Public Const ID_PURCHASING_ORDER As Integer = 16002
    Public Const ID_PURCHASING_JOB_ORDER As Integer = 16003
    Public Const ID_PURCHASING_PRINT_ISSUED_PURCHASE_ORDERS As Integer = 16004
    Public Const ID_PURCHASING_DROP_SHIP_WIZARD As Integer = 16005
    Public Const ID_PURCHASING_SPECIAL_ORDER_WIZARD As Integer = 16006
    Public Const ID_PURCHASING_INVOICE As Integer = 16007
    Public Const ID_PURCHASING_REPORTS As Integer = 16008
    Public Const ID_PURCHASING_VENDOR As Integer = 16009
    Public Const ID_PURCHASING_ORDER_NEW As Integer = 16010
    Public Const ID_PURCHASING_ORDER_DELETE As Integer = 16011
#End Region

#Region "Sales Menu"
    ''' <summary>
    ''' Sales is the largest menu block, 17001 to 17064. Blank lines split it into order actions,
    ''' scheduling and totals, management views, printing, management configuration, and emailing.
    ''' </summary>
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

    ''' <summary>
    ''' Scheduling states and total selectors follow directly on 17029 without a gap, from 17030 to
    ''' 17039.
    ''' </summary>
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

    ''' <summary>
    ''' The print variants per document type (quote, service, credit) run from 17044 to 17053. They
    ''' continue the numbering after the management entries rather than sitting next to the earlier
    ''' print items.
    ''' </summary>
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

    ''' <summary>
    ''' The e-mail variants from 17055 to 17064 mirror the print variants above, document type by
    ''' document type.
    ''' </summary>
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
#End Region

#Region "Shipping Menu"
    ''' <summary>
    ''' Shipping entries run from 18001 to 18009. The two package entries at 18007 and 18008 form a
    ''' checked/unchecked pair.
    ''' </summary>
    Public Const ID_SHIPPING As Integer = 18001
    Public Const ID_SHIPPING_PREPARE_SHIPMENTS As Integer = 18002
    Public Const ID_SHIPPING_PACKAGE_SHIPMENTS As Integer = 18003
    Public Const ID_SHIPPING_PRINT_EXPORT_SHIPMENTS As Integer = 18004
    Public Const ID_SHIPPING_REPORTS As Integer = 18005
    Public Const ID_SHIPPING_TRACK As Integer = 18006
    Public Const ID_SHIPPING_ICON_PACKAGECHECKED As Integer = 18007
    Public Const ID_SHIPPING_ICON_PACKAGEUNCHECKED As Integer = 18008
    Public Const ID_SHIPPING_AUTOPACKAGE As Integer = 18009
#End Region

#Region "Job Menu"
    ''' <summary>
    ''' The Job block runs from 19001 to 19029 with no gaps.
    ''' </summary>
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
    ''' <summary>
    ''' The _RED entries from 19023 to 19029 are separate IDs that repeat the names of earlier job
    ''' images (folders, labor, material, subcontract, other, billing).
    ''' </summary>
    Public Const ID_JOB_CLOSEDFOLDER_RED As Integer = 19023
    Public Const ID_JOB_OPENFOLDER_RED As Integer = 19024
    Public Const ID_JOB_LABOR_RED As Integer = 19025
    Public Const ID_JOB_MATERIAL_RED As Integer = 19026
    Public Const ID_JOB_SUBCONTRACT_RED As Integer = 19027
    Public Const ID_JOB_OTHER_RED As Integer = 19028
    Public Const ID_JOB_BILLING_RED As Integer = 19029

#End Region

#Region "WebOrders Menu"
    ''' <summary>
    ''' WebOrders entries run from 20001 to 20008. Two of them, 20005 and 20006, are named as icons
    ''' rather than commands.
    ''' </summary>
    Public Const ID_WEBORDERS As Integer = 20001
    Public Const ID_WEBORDERS_IMPORT_SALES_ORDERS As Integer = 20002
    Public Const ID_WEBORDERS_EXPORT_CUSTOMER_LIST As Integer = 20003
    Public Const ID_WEBORDERS_EXPORT_PRODUCT_LIST As Integer = 20004
    Public Const ID_WEBORDERS_ICON_REQUIRED As Integer = 20005
    Public Const ID_WEBORDERS_ICON_KEY As Integer = 20006
    Public Const ID_WEBORDERS_SYNC As Integer = 20007
    Public Const ID_WEBORDERS_XPATH As Integer = 20008
#End Region

#Region "Accounting Menu"
    ''' <summary>
    ''' Accounting entries run from 21001 to 21007.
    ''' </summary>
    Public Const ID_ACCOUNTING As Integer = 21001
    Public Const ID_ACCOUNTING_START_VELVATRA As Integer = 21002
    Public Const ID_ACCOUNTING_START_QUICKBOOKS As Integer = 21003
    Public Const ID_ACCOUNTING_SYNCHRONIZE As Integer = 21004
    Public Const ID_ACCOUNTING_CONFIGURE_MERCHANT_SERVICE_CONNECTION As Integer = 21005
    Public Const ID_ACCOUNTING_MANAGE_MERCHANT_SERVICE As Integer = 21006
    Public Const ID_ACCOUNTING_TRANSACTION_DATE As Integer = 21007
#End Region

#Region "Help Menu"
    ''' <summary>
    ''' Help is the second-largest menu block, 22001 to 22017.
    ''' </summary>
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
#End Region

#Region "Email Menu"
    ''' <summary>
    ''' Email entries run from 23001 to 23012.
    ''' </summary>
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
#End Region

#Region "Report Menu"
    ''' <summary>
    ''' Report entries run from 24001 to 24008.
    ''' </summary>
    Public Const ID_REPORT As Integer = 24001
    Public Const ID_REPORT_ADD As Integer = 24002
    Public Const ID_REPORT_EXPORT As Integer = 24003
    Public Const ID_REPORT_IMPORT As Integer = 24004
    Public Const ID_REPORT_MOVING As Integer = 24005
    Public Const ID_REPORT_DELETE As Integer = 24006
    Public Const ID_REPORT_MOVE As Integer = 24007
    Public Const ID_REPORT_LIST As Integer = 24008
#End Region

#Region "Window Menu"
    ''' <summary>
    ''' The Window and EDI blocks are the smallest menus, with three items and one item
    ''' respectively.
    ''' </summary>
    Public Const ID_WINDOW As Integer = 25001
    Public Const ID_WINDOW_TILE_HORIZONTALLY As Integer = 25002
    Public Const ID_WINDOW_TILE_VERTICALLY As Integer = 25003
    Public Const ID_WINDOW_CASCADE As Integer = 25004
#End Region

#Region "EDI Menu"
    Public Const ID_EDI As Integer = 26001
    Public Const ID_EDI_MANAGER As Integer = 26002
#End Region

    ''' <summary>
    ''' These two are named as bases rather than single items. They sit 100 apart, so 40000 to 40099
    ''' lies below the priority base.
    ''' </summary>
    Public Const ID_ACTIVITIES_STATUSCODE_BASE As Integer = 40000
    Public Const ID_ACTIVITIES_PRIORITYCODE_BASE As Integer = 40100

#Region "Job Tree"
    ''' <summary>
    ''' Context-menu and tree blocks from 50001 onward reuse the thousand-wide layout of the menus
    ''' above, with the tree's own ID at x001.
    ''' </summary>
    Public Const ID_JOBTREE As Integer = 50001
    Public Const ID_JOBTREE_ADD_PHASE As Integer = 50002
    Public Const ID_JOBTREE_COPY_PHASE As Integer = 50003
    Public Const ID_JOBTREE_REMOVE_PHASE As Integer = 50004
    Public Const ID_JOBTREE_ADD_LABOR_BUDGET As Integer = 50005
    Public Const ID_JOBTREE_ADD_MATERIAL_BUDGET As Integer = 50006
    Public Const ID_JOBTREE_ADD_SUBCONTRACT_BUDGET As Integer = 50007
    Public Const ID_JOBTREE_ADD_OTHER_COSTS_BUDGET As Integer = 50008
    Public Const ID_JOBTREE_ADD_BILLING_AMOUNT As Integer = 50009
#End Region

#Region "Shortcut Bar View PopupBar (Activities Checklist)"
    ''' <summary>
    ''' Related-add entries for the activities checklist run consecutively from 51001 to 51021.
    ''' </summary>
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


    ''' <summary>
    ''' The other-contact popup starts at 51100, leaving 51022 to 51099 free after the related-add
    ''' entries.
    ''' </summary>
    Public Const ID_ACTIVITIES_OTHERCONTACT_POPUP As Integer = 51100
    Public Const ID_ACTIVITIES_OTHERCONTACT_CONVERT As Integer = 51101

    ''' <summary>
    ''' Each custom related-add entry is this base plus its slot number, so slot 7 is 51907 and slot
    ''' 20 is 51920. Slots beyond 20 would need new constants.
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
#End Region

#Region "ImportData ImportDataCellTree"
    ''' <summary>
    ''' The three import-data trees each take a thousand-wide block (52001, 53001, 54001), with the
    ''' tree's own ID at x001.
    ''' </summary>
    Public Const ID_IMPORTDATACELLTREE As Integer = 52001
    Public Const ID_IMPORTDATACELLTREE_CUT As Integer = 52002
    Public Const ID_IMPORTDATACELLTREE_COPY As Integer = 52003
    Public Const ID_IMPORTDATACELLTREE_PASTE As Integer = 52004
    Public Const ID_IMPORTDATACELLTREE_FIND_NEXT As Integer = 52005
    Public Const ID_IMPORTDATACELLTREE_ADVANCED_TRANSFORMATION As Integer = 52006

#End Region

#Region "ImportData ImportDataColumnTree"
    Public Const ID_IMPORTDATACOLUMNTREE As Integer = 53001
    Public Const ID_IMPORTDATACOLUMNTREE_RENAME_COLUMN As Integer = 53002
    Public Const ID_IMPORTDATACOLUMNTREE_ADD_COLUMN As Integer = 53003
    Public Const ID_IMPORTDATACOLUMNTREE_FIND As Integer = 53004
    Public Const ID_IMPORTDATACOLUMNTREE_REPLACE As Integer = 53005
    Public Const ID_IMPORTDATACOLUMNTREE_ADVANCED_TRANSFORMATION As Integer = 53006
#End Region

#Region "ImportData DestinationMapTree"
    Public Const ID_IMPORTDATADESTINATIONMAPTREE As Integer = 54001
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_REMOVE_FIELD_MAPPING As Integer = 54002
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_REMOVE_ALL_FIELD_MAPPING As Integer = 54003
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_CONSTANT As Integer = 54004
    Public Const ID_IMPORTDATADESTINATIONMAPTREE_CONVERSION As Integer = 54005

#End Region

#Region "GridTree"
    ''' <summary>
    ''' GridTree entries run from 55001 to 55005.
    ''' </summary>
    Public Const ID_GRIDTREE As Integer = 55001
    Public Const ID_GRIDTREE_COPY As Integer = 55002
    Public Const ID_GRIDTREE_PRINT_GRID As Integer = 55003
    Public Const ID_GRIDTREE_RESTORE_SETTINGS As Integer = 55004
    Public Const ID_GRIDTREE_SEND_TO_EXCEL As Integer = 55005

#End Region

#Region "SBCP Icons"

    ''' <summary>
    ''' Status-bar entries run from 56001 to 56004.
    ''' </summary>
    Public Const ID_STATUSBAR As Integer = 56001
    Public Const ID_STATUSBAR_COMPANY As Integer = 56002
    Public Const ID_STATUSBAR_USER As Integer = 56003
    Public Const ID_STATUSBAR_DATE As Integer = 56004

#End Region

#Region "Dashboard"
    ''' <summary>
    ''' These three are written in hexadecimal, unlike the rest. For example, &amp;HE701 is 59137,
    ''' which places them between the status-bar block ending at 56004 and the dashboard popup
    ''' starting at 60000.
    ''' </summary>
    Public Const ID_INDICATOR_CAPS As Integer = &HE701
    Public Const ID_INDICATOR_NUM As Integer = &HE702
    Public Const ID_INDICATOR_SCRL As Integer = &HE703

#End Region

#Region "Dashboard Popup"
    ''' <summary>
    ''' This block starts at 60000 itself rather than 60001, and 60004 is not assigned.
    ''' </summary>
    Public Const ID_DASHBOARD_POPUP As Integer = 60000
    Public Const ID_DASHBOARD_POPUP_RENAME As Integer = 60001
    Public Const ID_DASHBOARD_POPUP_CHANGE_REPORT As Integer = 60002
    Public Const ID_DASHBOARD_REVERT As Integer = 60003

    Public Const ID_DASHBOARD_WINDOWPOP As Integer = 60005
    Public Const ID_DASHBOARD_AUTOREFRESH As Integer = 60006
    Public Const ID_DASHBOARD_POPUP_CHANGE_REPORT_PARAMETERS As Integer = 60007
    Public Const ID_DASHBOARD_POPUP_REFRESH As Integer = 60008

#End Region

#Region "Attachments Popup"
    ''' <summary>
    ''' The Attachments and Document Management groups also use the x000 value for the group and
    ''' count their items up from x001.
    ''' </summary>
    Public Const ID_ATTACHMENTS As Integer = 61000
    Public Const ID_ATTACHMENTS_ATTACH As Integer = 61001
    Public Const ID_ATTACHMENTS_VIEW As Integer = 61002
#End Region

#Region "Document Management Popup"
    Public Const ID_DOCUMENT_MANAGEMENT As Integer = 62000
    Public Const ID_DOCUMENT_MANAGEMENT_ADD_BAR As Integer = 62001
    Public Const ID_DOCUMENT_MANAGEMENT_ADD_BUTTON As Integer = 62002
#End Region


#Region " Class Methods Icon_Image() and Icon_Get() "
    ''' <summary>
    ''' Cache shared by every caller and keyed by image ID only, never by width. The icon stored for
    ''' an ID is whatever the first request fetched, including Nothing when that lookup failed.
    ''' </summary>
    Private Shared _Icons As New Dictionary(Of Integer, System.Drawing.Icon)
    ''' <summary>
    ''' Chooses the path Icon_Image takes. While it is False, Icon_Image skips the cache and
    ''' Icon_Get is not involved at all.
    ''' </summary>
    Private Shared UsingResourceFile As Boolean = False
    ''' <summary>
    ''' Returns a bitmap for ImageID at the given width, defaulting to 16, or Nothing if no image
    ''' could be produced. The return value starts as Nothing, so every branch that finds no image,
    ''' or throws, ends with Nothing.
    ''' </summary>
    Public Shared Function Icon_Image(ImageID As Integer, Optional Width As Integer = 16) As Image
        Icon_Image = Nothing
        Try
            ' In the cached branch, a Nothing from Icon_Get falls through to the end of the
            ' function, and the initial Nothing is returned.
            If UsingResourceFile Then
                Dim Ico As System.Drawing.Icon = Icon_Get(ImageID, Width)
                If Ico IsNot Nothing Then
                    ' ToBitmap converts the resized icon copy that Icon_Get returned, so the
                    ' bitmap matches the width passed in.
                    Return Ico.ToBitmap
                End If
            Else
                ' Direct path: asks CommandBarUtilities for the image at this width in its normal
                ' state, without touching the _Icons cache.
                Icon_Image = CommandBarUtilities.GetImage(ImageID, Width, XtremeCommandBars.XTPImageState.xtpImageNormal)
            End If
        Catch ex As Exception
            ' Failures are logged with the ID, width and exception message, and are not rethrown.
            ' The caller only sees Nothing.
            ErrorLog.MsgLog("Icons.Icon_Image failed for ID:{0}, Width:{1}, Msg:{2}.".FormatWith(ImageID, Width, ex.Message), Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Returns an icon for ImageID sized to Width by Width, or Nothing. The first request for an ID
    ''' fetches from CommandBarUtilities and caches the result. Later requests for that ID reuse the
    ''' cached icon, whatever width it was fetched at, and resize a copy. For example,
    ''' Icon_Get(ID_SAVE, 32) caches a 32-pixel icon; a later Icon_Get(ID_SAVE, 16) resizes that
    ''' cached icon to 16.
    ''' </summary>
    Public Shared Function Icon_Get(ImageID As Integer, Optional Width As Integer = 16) As Icon
        Dim saveIcon As Icon = Nothing
        Try
            ' A hit returns the cached entry, even when it is Nothing. An ID whose first lookup
            ' failed is therefore never fetched again for the life of the process.
            If _Icons.Count > 0 AndAlso _Icons.ContainsKey(ImageID) Then
                saveIcon = _Icons(ImageID)
            Else
                Try
                    ' The width passed in here only affects the first fetch for this ID, because
                    ' the result is stored under the ID alone.
                    saveIcon = CommandBarUtilities.GetIcon(ImageID, Width, XtremeCommandBars.XTPImageState.xtpImageNormal)
                    If saveIcon Is Nothing Then
                        Debug.Print("icon not found, need to add: id " & ImageID.ToString)
                    End If
                Catch
                Finally
                    ' Runs in Finally so that the ID is cached even when GetIcon throws or returns
                    ' Nothing. This Add is reached only when the key is absent, so it cannot hit a
                    ' duplicate key.
                    _Icons.Add(ImageID, saveIcon)
                End Try
            End If
            Try
                If saveIcon IsNot Nothing Then
                    ' Icon's copy-and-resize constructor picks the closest size held in the source
                    ' icon. The caller gets a new Icon each time, while the cached one stays
                    ' unchanged. If this constructor throws, the cached instance itself is
                    ' returned unchanged.
                    saveIcon = New Icon(saveIcon, Width, Width)
                End If
            Catch
            End Try
        Catch
        End Try
        ' All exceptions in this method are swallowed. Whatever saveIcon holds at that point (the
        ' cached icon, a resized copy, or Nothing) is returned.
        Return saveIcon
    End Function

    ''' <summary>
    ''' Loads an icon file named FileName from the folder Path. It shows an exclamation message box
    ''' and returns Nothing when the folder or the file does not exist. It does not use the _Icons
    ''' cache or any image ID.
    ''' </summary>
    Public Shared Function Icon_FromFile(FileName As String, Optional Path As String = "C:\Acctivate\IconExperience\All ICOs") As Icon
        If Not Common.DirExists(Path) Then
            MsgBox("The path " & Common.QuotedText(Path, """", False, False) & " does not exist.", MsgBoxStyle.Exclamation)
            Return Nothing
        End If
        ' Path.Combine returns FileName unchanged when FileName is already rooted. An absolute
        ' FileName is then used as-is, though Path must still exist to pass the check above.
        FileName = IO.Path.Combine(Path, FileName)
        If Not Common.FileExists(FileName) Then
            MsgBox("Could not find " & Common.QuotedText(FileName, """", False, False) & ".", MsgBoxStyle.Exclamation)
            Return Nothing
        End If
        ' Only missing paths are handled above. A file that exists but is not a readable icon
        ' makes the Icon constructor throw, and the exception reaches the caller.
        Return New Icon(FileName)
    End Function
    ''' <summary>
    ''' Builds a new ImageList holding a 16-pixel image for each requested ID, keyed by the ID's
    ''' decimal text. The images come from Icon_Image, so they follow whichever path
    ''' UsingResourceFile selects.
    ''' </summary>
    Public Shared Function ImageList(RequestedIcons As Integer()) As System.Windows.Forms.ImageList
        Dim IconList As New System.Windows.Forms.ImageList
        For Each id As Integer In RequestedIcons
            ' The width is fixed at 16 here, which matches the default 16 by 16 image size of a
            ' new ImageList.
            Dim iconImage As Image = Icon_Image(id, 16)
            ' IDs that yield no image are skipped rather than added as blanks, so positions can
            ' shift. If the second of three IDs fails, the third ends up at index 1. Look images
            ' up by key, for example "10005", rather than by position in the input array.
            If iconImage IsNot Nothing Then IconList.Images.Add(id.ToString, iconImage)
        Next
        Return IconList
    End Function
#End Region

End Class 'Icons
End Namespace
