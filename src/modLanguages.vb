' Holds the user-facing message texts as module-level strings. The LANG_ entries are public
' fields, so any code can reassign them at run time. The CONST_ and LNG entries are constants,
' fixed when the program is built and not changeable afterwards. Several texts carry placeholder
' tokens or refer to each other's wording.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.CallType

Module modLanguages

    Public LANG_CONNECT_TO As String = "Connect to"
    Public LANG_INVALID_USERNAME_PASSWORD As String = "Invalid User name or Password"

    Public LANG_NONE As String = "None"

    ''' <summary>
    ''' The 30-day period is written into the sentence itself, just as the 15-day extension is in
    ''' LANG_TRAIL_EXTENDED.
    ''' </summary>
    Public LANG_LICENSE_DESC As String = "This product can be evaluated for 30 days before you decide if the application meets your requirements."
    ''' <summary>
    ''' The [X] token marks where the number of remaining days goes, and the text is stored with the
    ''' token in it.
    ''' </summary>
    Public LANG_DAYS_LEFT As String = "You have [X] days left to evaluate the product."
    Public LANG_LICENSE_INFORMATION As String = "License Information"
    Public LANG_LICENSE_NOTE As String = "NOTE: Registration requires a live connection to our server!"
    Public LANG_LICENSE_ENTER_AGAIN As String = "Registered Email and license key are required fields!"
    Public LANG_LICENSE_INVALID As String = "Invalid License Information!"
    Public LANG_TRAIL_EXTENDED As String = "The trial of this product is successfully extended to 15 more days"
    Public LANG_LICENSE_APPLIED_SUCCESSFULLY As String = "License succesfully applied for all users of this product"
    Public LANG_LICENSE_FAILED_POSSIBLE_REASON As String = "Possible Reason: Please check your internet connection!"


    ''' <summary>
    ''' The text starts with a space, which shows wherever it is displayed or appended to other
    ''' text.
    ''' </summary>
    Public Const CONST_EXPORT_INCOMPLETE_INFORMATION As String = " Incomplete information. Please try again!"
    Public Const CONST_SELECT_FOLDER_TO_SAVE_MDB As String = "Select a folder to save the MDB file"
    Public Const CONST_CONNECTION_FAILED As String = "Test connection failed!"
    Public Const CONST_CONNECTION_SUCCEEDED As String = "Test connection succeeded!"
    Public Const CONST_INVALID_FOLDER As String = "Invalid Folder"
    Public Const CONST_CLICK_PLUS_TO_ADD_FOLDER As String = "Click the plus (+) button to add the selected folder"
    Public Const CONST_CLICK_PLUS_TO_ADD_MAILBOX As String = "Click the plus (+) button to add the selected mailbox"
    Public Const CONST_DIALOG_SELECT_MAILBOX As String = "Select an exchange mailbox to monitor"
    ''' <summary>
    ''' This is the same sentence as LANG_DAYS_LEFT but with the token [LF], so a replacement aimed
    ''' at one token leaves the other message untouched.
    ''' </summary>
    Public Const CONST_LICENSE_TRAIL_DAYS_LEFT As String = "You have [LF] days left to evaluate the product."
    Public Const CONST_CHECK_PERMISSION As String = "Not adequate permission over the folder/items!"

    Public Const CONST_OUTLOOK2003_NEEDED As String = "Outlook 2003 or later required to use this application!"
    Public Const CONST_ERROR_RUNNING_EXE As String = "Exception occured when running the file"

    ''' <summary>
    ''' CONST_EXCEPTION_DESCRIPTION_2 quotes this caption by name, so changing either text means
    ''' changing the other to keep them matching.
    ''' </summary>
    Public Const CONST_VIEW_REPORT As String = "View Report"
    Public Const CONST_HIDE_REPORT As String = "Hide Report"
    Public Const CONST_EXCEPTION_DESCRIPTION As String = "An unknown exception has occured. A report on the exception has been generated. It is highly recommended that you send this report to us to help diagnose the exception."
    Public Const CONST_EXCEPTION_DESCRIPTION_2 As String = "The information contained in this report is taken from this application for quality control only, not for marketing purposes or for monitoring individual users or machines. You can opt to view the detail of the report by clicking 'View Report' button."
    Public Const CONST_EXCEPTION_LEARN As String = "To learn more about the error reporting,"
    Public Const CONST_SEND_DIRECTLY As String = "Send directly"
    Public Const CONST_OPEN_EMAIL As String = "Open Email"
    Public Const LNGUNREG As String = "Unregistered version!"
    Public Const LNGTRIALENDED As String = "The trial period has lapsed! You need to register to use this application further!"
    Public Const CONST_TEMPORARY_LICENSE_ALREADY_USED As String = "Sorry, the temporary license has already been used!"
End Module
