''' <summary>
''' Maps positive message codes to fixed English text. The code itself is the key: the tens part
''' picks a group and the last digit picks the entry. Renumbering an entry changes which text every
''' caller gets for that number.
''' </summary>
Public Module MessageTable

    ''' <summary>
    ''' Returns the text for messageId. Codes 1 to 429 are defined, with gaps. Values below 1 return
    ''' "" before any lookup. Positive codes with no matching entry, including every code above 429,
    ''' return Nothing rather than "". VB's = operator treats the two alike, but member calls such
    ''' as .Length on Nothing throw. Because module members can be called without the module name,
    ''' GetMessageText is reachable across the project.
    ''' </summary>
    Function GetMessageText(ByVal messageId As Integer) As String
        ' This guard also keeps iO non-negative. VB's Mod takes the sign of the dividend, so
        ' without it a negative code would give a negative last digit. For example, -3 would give
        ' iT 0 and iO -3, which no Case matches.
        If messageId < 1 Then Return ""
        ' Starting from Nothing, each branch's += yields exactly its literal, because VB string
        ' concatenation treats Nothing as empty. Only one branch can run per call, so no text is
        ' ever appended twice. If no branch matches, the value stays Nothing and is returned as
        ' is.
        Dim result As String = Nothing
        ' Integer division drops the last digit. For example, 347 \ 10 = 34 and 5 \ 10 = 0. The
        ' Integer result widens to Long, and the Case labels below compare against it.
        Dim iT As Long = messageId \ 10
        ' Always 0 to 9 here because messageId is at least 1. For example, 347 Mod 10 = 7, so 347
        ' selects group 34, entry 7, "Note".
        Dim iO As Long = messageId Mod 10
        ' Groups past 9 are how codes of three digits are reached. For example, 105 gives group
        ' 10, entry 5, "ACTIVATION KEY", and 429 gives group 42, entry 9. A new group needs its
        ' own Case with the next tens value. An unused digit inside an existing group can be
        ' filled without touching other codes.
        Select Case iT
            ' Group 0 holds codes 1 to 9. Entry 0 here would be code 0, which the guard rejects,
            ' so the group starts at 1.
            Case 0
                ' The inner Select Case for group 0 only ever sees iO values 1 to 9, because code
                ' 0 never gets past the guard. Each Case is a distinct constant, so the order of
                ' the arms has no effect on which text is found. Only the digit value decides the
                ' entry.
                Select Case iO
                    ' Code 1 traces as 1 \ 10 = 0 and 1 Mod 10 = 1, which lands here. It is the
                    ' smallest code that returns text rather than "".
                    Case 1 : result += "No database specified."
                    Case 2 : result += "Get license now?"
                    ' Code 3 repeats the question from code 2 after its own sentence, but the two
                    ' are separate literals. Editing the wording of code 2 leaves the end of code
                    ' 3 as it is.
                    Case 3 : result += "Trial Period has ended. Get license now?"
                    ' This text has no closing period, unlike the entries around it, and it is
                    ' returned exactly as stored.
                    Case 4 : result += "You can get a license at a later date"
                    ' Codes 5 and 6 are halves of one sentence. Code 5 ends without a trailing
                    ' space and code 6 starts with one, so the space between them belongs to code
                    ' 6.
                    Case 5 : result += "The trial period for this database (.apy7 file) will end in"
                    ' For code 6, 6 \ 10 = 0 and 6 Mod 10 = 6. If code 5, a count such as 14 and
                    ' code 6 are joined with no other separators, the result reads "will end in14
                    ' days." The space after the count comes from this literal, so any space
                    ' before the count has to be added by whoever joins the parts.
                    Case 6 : result += " days. Activation with an ACTIVATION KEY will provide unlimited access."
                    ' This phrase ends without a question mark, colon or trailing space. Anything
                    ' appended after it would follow directly.
                    Case 7 : result += "Confirm deletion of the appointment"
                    Case 8 : result += "Palm Datebook imported successfully."
                    ' Code 9 is the last entry in group 0. Code 10 starts group 1, because 10 \ 10
                    ' = 1.
                    Case 9 : result += "File import aborted!"
                End Select
            ' Group 1 covers codes 10 to 19. Unlike group 0, its entry 0 can be reached: 10 \ 10 =
            ' 1 and 10 Mod 10 = 0 select the weekday message below.
            Case 1
                Select Case iO
                    Case 0 : result += "At least one weekday has to be selected!"
                    Case 1 : result += "ID conflict! Treat as new appointment?"
                    Case 2 : result += "Must be valid number"
                    ' The range 1-255 exists only as words in this text. The only number this
                    ' function checks is messageId itself.
                    Case 3 : result += "Out of range (1-255)"
                    ' Code 14 stops mid-phrase with no trailing space or punctuation. Text placed
                    ' straight after it, such as a name, needs its own leading space, or the two
                    ' words run together.
                    Case 4 : result += "Confirm deletion of"
                    ' This whole prompt is one literal with no vbCrLf, so it is a single line of
                    ' text no matter how long it is.
                    Case 5 : result += "Either LAST NAME, FIRST NAME or COMPANY have to be specified. Alternatively DELETE record or leave unchanged (ESC)!"
                    Case 6 : result += "Update impossible"
                    Case 7 : result += "Palm Address File imported successfully."
                    Case 8 : result += "Select item"
                    Case 9 : result += "Confirm deletion of category. All items will be transferred to the UNFILED category."
                End Select
            ' Group 2 covers codes 20 to 29. For example, 27 gives iT 2 and iO 7, the memo
            ' deletion prompt.
            Case 2
                Select Case iO
                    Case 0 : result += "Discard changes?"
                    Case 1 : result += "No valid amount"
                    ' The = sign inside this literal is plain text. Nothing in the string is
                    ' evaluated.
                    Case 2 : result += "Amount = 0! Accept?"
                    Case 3 : result += "Task already completed. Due Date cannot be changed."
                    Case 4 : result += "Date in the past!"
                    ' Codes 25, 27 and 29 end with a colon and no space. A name appended directly
                    ' follows the colon with no gap.
                    Case 5 : result += "Confirm deletion of Item:"
                    Case 6 : result += "Store record?"
                    Case 7 : result += "Confirm deletion of memo:"
                    Case 8 : result += "Palm Memopads imported successfully."
                    Case 9 : result += "Confirm deletion of task:"
                End Select
            ' Group 3 covers codes 30 to 39. The password and key messages run from 34 into group
            ' 4, so neighbouring numbers sit in different Case blocks.
            Case 3
                Select Case iO
                    Case 0 : result += "Palm Todo List imported successfully."
                    Case 1 : result += "No record found"
                    Case 2 : result += "Conversion error (binary to string)!"
                    Case 3 : result += "Irregular Binary String"
                    Case 4 : result += "No Valid Key"
                    Case 5 : result += "Fatal error: Wrong Password"
                    Case 6 : result += "Fatal error: Key too short"
                    Case 7 : result += "Too many attempts. The program will be closed."
                    ' Code 38 states a minimum of 8 characters, and code 40 gives the same figure
                    ' in other words. Both are text only, and neither is tied to any length check
                    ' in this function.
                    Case 8 : result += "Password (minimum 8 Characters):"
                    Case 9 : result += "Request Password"
                End Select
            ' Group 4 covers codes 40 to 49. For example, 49 \ 10 = 4 and 49 Mod 10 = 9 select the
            ' date prompt at the end of the block.
            Case 4
                Select Case iO
                    Case 0 : result += "Passphrase too short (minimum 8 char)!"
                    Case 1 : result += "Retype Password"
                    Case 2 : result += "Confirm passphrase:"
                    Case 3 : result += "Input Error"
                    Case 4 : result += "Keystring error! Contact the software provider. The program will be closed"
                    Case 5 : result += "No password entered."
                    ' The "Error 103" in this text is part of the literal and is not taken from
                    ' code 103, which holds a different text about the import procedure.
                    Case 6 : result += "DB not usable (Error 103): no keystring."
                    Case 7 : result += "Fatal Error: No Keystring."
                    Case 8 : result += "Fatal Error: Wrong keystring!"
                    Case 9 : result += "Please insert a date in this field."
                End Select
            ' Group 5 mixes messages for codes 50 to 52 with short labels for codes 53 to 59. The
            ' labels continue into group 6 up to code 68.
            Case 5
                Select Case iO
                    ' Code 50 ends after "must be" with no trailing space and no value.
                    Case 0 : result += "Filename must be"
                    Case 1 : result += "File format not recognized."
                    Case 2 : result += "No free category ID number!"
                    ' The text "Address" for code 53 also appears for codes 314 and 383. Each is
                    ' its own entry, so changing one leaves the others as they are.
                    Case 3 : result += "Address"
                    Case 4 : result += "Phone"
                    Case 5 : result += "Email"
                    Case 6 : result += "Home"
                    Case 7 : result += "Business"
                    Case 8 : result += "Work"
                    Case 9 : result += "Other"
                End Select
            ' Group 6 holds codes 60 to 69. For example, 66 gives iT 6 and iO 6, "Unfiled".
            Case 6
                Select Case iO
                    Case 0 : result += "Fax"
                    Case 1 : result += "Web"
                    Case 2 : result += "Website"
                    Case 3 : result += "Biz"
                    Case 4 : result += "Pager"
                    Case 5 : result += "Main"
                    Case 6 : result += "Unfiled"
                    Case 7 : result += "Mobile"
                    ' Code 68 has the same text as codes 293 and 347, but each code is looked up
                    ' on its own.
                    Case 8 : result += "Note"
                    ' Codes 69 to 73 are single letters. Keep them as they stand; each is a
                    ' separate code.
                    Case 9 : result += "M"
                End Select
            ' Group 7 covers codes 70 to 79, with 74 unassigned. For example, 75 gives iT 7 and iO
            ' 5, "Gov. ID".
            Case 7
                Select Case iO
                    Case 0 : result += "F"
                    Case 1 : result += "H"
                    Case 2 : result += "W"
                    ' No entry for 74. That code falls through and returns Nothing.
                    Case 3 : result += "E"

                    Case 5 : result += "Gov. ID"
                    Case 6 : result += "Spouse"
                    Case 7 : result += "Children"
                    Case 8 : result += "Birthday"
                    ' Code 79 ends with a colon and no space, the same pattern as codes 25 and 27.
                    Case 9 : result += "Confirm deletion of record:"
                End Select
            ' Group 8 covers codes 80 to 89, and every digit from 0 to 9 has an entry.
            Case 8
                Select Case iO
                    Case 0 : result += "Confirm deletion of ALL records!"
                    Case 1 : result += "Are you sure?"
                    Case 2 : result += "Confirm deletion of all completed tasks"
                    ' Code 83 ends with "#" and nothing after it, as code 206 does. Neither
                    ' literal carries a number; only the stored text is returned.
                    Case 3 : result += "Fatal Error #"
                    Case 4 : result += "Error!"
                    Case 5 : result += "Password not correct!"
                    Case 6 : result += "Not a valid .APY7-File"
                    ' Codes 87 and 88 are short labels kept in the same table as the long prompts
                    ' and looked up the same way.
                    Case 7 : result += "All Files"
                    Case 8 : result += "Open"
                    Case 9 : result += "Enter name of new database"
                End Select
            ' Group 9 covers codes 90 to 99. Code 92 below is one of the few entries built from
            ' several literals joined with &.
            Case 9
                Select Case iO
                    Case 0 : result += "No valid password!"
                    Case 1 : result += "For further use, you will have to adjust your system date!"
                    ' The message is assembled with & and vbCrLf. Two vbCrLf in a row produce an
                    ' empty line between paragraphs. The doubled quotes inside the literal yield
                    ' single quote characters in the text.
                    Case 2 : result += "Databases (files containing data) generated with ""APY7"", containing the encrypted data, will not be accessible after the evaluation period, unless activated with an ACTIVATION KEY. The key is tied to the machine on which the database is installed. Moving it to another harddisk will require a new ACTIVATION KEY." & vbCrLf & vbCrLf & "How to get the ACTIVATION KEY:" & vbCrLf & "1. connect to the DRALANO web-site (Button: ""Get Activation Key"" or go to http://www.dralano.example)" & vbCrLf & "2. enter the DATABASE-CODE (25 character long textstring) in the form," & vbCrLf & "3. pay the fee online by credit card through the specified secure payment service," & vbCrLf & "4. specify the email address to which the ACTIVATION KEY will be sent within 24 hours." & vbCrLf & vbCrLf & "The program itself (apy7.exe) does not require registration or activation; there are neither time-limits nor restrictions regarding its features and functions, as long as it is used according to the terms of the license agreement. Copying and/or distribution of the software package is encouraged."
                    ' The figure of 3 days is part of the literal. No calculation in this function
                    ' produces it.
                    Case 3 : result += "The database has been installed on a different harddisk. Within 3 days, a new Activation Key will be required."
                    Case 4 : result += "The database has been modified by a more recent software version of APY7. Access denied. Please, download the update from www.dralano.example."
                    Case 5 : result += "Opening Database aborted. The program will be closed."
                    Case 6 : result += "Crucial system data missing. Database (.APY7 file) cannot be opened, nor automatically repaired. Exiting program."
                    Case 7 : result += "Opening database unsuccessful."
                    Case 8 : result += "Passphrase input aborted. Program will be closed."
                    ' Code 99 ends with a colon, like codes 38 and 42, so it reads as a prompt
                    ' that expects input after it.
                    Case 9 : result += "New Passphrase (minimum 8 characters):"
                End Select
            ' Group 10 covers codes 100 to 109.
            Case 10
                ' Group 10 uses the same digit split as the other groups. For example, 100 \ 10 =
                ' 10 and 100 Mod 10 = 0 pick "Select item!".
                Select Case iO
                    ' Code 100 differs from code 18 only by the exclamation mark. They are
                    ' separate entries.
                    Case 0 : result += "Select item!"
                    ' The "Error 101" in this literal matches its own code, because 101 \ 10 = 10
                    ' and 101 Mod 10 = 1 land on this Case.
                    Case 1 : result += "Error 101: Invalid item! Cannot be changed."
                    Case 2 : result += "Confirm deletion of ALL records in this CATEGORY!"
                    Case 3 : result += "Error encountered during import procedure."
                    ' Code 104 begins with a lower-case word and no leading space. A count placed
                    ' directly before it, such as 12, gives "12records imported."
                    Case 4 : result += "records imported."
                    Case 5 : result += "ACTIVATION KEY"
                    Case 6 : result += "Enter the activation key (spaces allowed)"
                    Case 7 : result += "Database activated successfully."
                    Case 8 : result += "Database activation failed."
                    Case 9 : result += "Userdata not correct. Program will be closed."
                End Select
            ' Group 11 covers codes 110 to 119. The three numbered budget labels span codes 118,
            ' 119 and 120, across two groups.
            Case 11
                Select Case iO
                    Case 0 : result += "Wrong activation key!"
                    ' The leading space is part of the stored text for 111. Trimming it changes
                    ' the text returned for that code.
                    Case 1 : result += " items found"
                    Case 2 : result += "Contacts"
                    Case 3 : result += "Calendar"
                    Case 4 : result += "Diary"
                    Case 5 : result += "Memos"
                    Case 6 : result += "Tasks"
                    Case 7 : result += "Confidential"
                    Case 8 : result += "Budget 1"
                    Case 9 : result += "Budget 2"
                End Select
            ' Group 12 covers codes 120 to 129. For example, 127 gives iT 12 and iO 7.
            Case 12
                Select Case iO
                    Case 0 : result += "Budget 3"
                    Case 1 : result += "Budget"
                    Case 2 : result += "Due"
                    Case 3 : result += "Completed"
                    Case 4 : result += "Passphrase left unchanged."
                    Case 5 : result += "PIN not correct!"
                    Case 6 : result += "Enter PIN:"
                    Case 7 : result += "Outlook containes no contacts (addresses)."
                    Case 8 : result += "Outlook not installed."
                    Case 9 : result += "Wrong file version."
                End Select
            ' Group 13 covers codes 130 to 139, and every digit has an entry.
            Case 13
                Select Case iO
                    Case 0 : result += "File already compressed."
                    Case 1 : result += "File not compressed or compression format not recognized."
                    Case 2 : result += "Choose a Backup Folder"
                    Case 3 : result += "Zero length file."
                    Case 4 : result += "File not found (incorrect path)."
                    Case 5 : result += "Program already running on this machine."
                    Case 6 : result += "Compressed backup file created:"
                    Case 7 : result += "Backup failed."
                    ' Code 138 contains no vbCrLf, so it is one line of text however long it is.
                    Case 8 : result += "Original .apy7 file in destination folder will be saved as .apb file and replaced with restored file from backup-folder. Accept changes?"
                    Case 9 : result += "Confirm cancelling file restoring procedure."
                End Select
            ' Group 14 covers codes 140 to 149, with 148 unassigned. Code 149 is still reached,
            ' because each digit has its own Case.
            Case 14
                Select Case iO
                    Case 0 : result += "Access to the restored database requires entering passphrase again."
                    Case 1 : result += "Open restored file?"
                    Case 2 : result += "User login:"
                    Case 3 : result += "Private records are hidden."
                    Case 4 : result += "Select a folder:"
                    Case 5 : result += "Confirm deletion of file?"
                    Case 6 : result += "The database has been created successfully. Now you will have to login and enter your password once again."
                    Case 7 : result += "Choose folder to restore file to:"
                    ' No entry for 148. That code returns Nothing.
                    Case 9 : result += "Lower range limit for dates is"
                End Select
            ' Group 15 covers codes 150 to 159, with only 157 unassigned.
            Case 15
                Select Case iO
                    ' Codes 149 and 150 are the lower and upper limit prompts. Neither contains
                    ' the limit value itself, and neither ends with a trailing space.
                    Case 0 : result += "Upper range limit for dates is"
                    Case 1 : result += "No date fullfilling criteria available after start date this month. The start date will be anticipated or moved to next month. Starting with next month?"
                    ' Codes 152 and 153 read as one sentence around a value. Code 153 starts
                    ' without a leading space, unlike 111 or 6.
                    Case 2 : result += "All appointments until"
                    Case 3 : result += "will be deleted from the main database (.APY7 file)."
                    Case 4 : result += "Unknown error while creating new Archive file."
                    Case 5 : result += "Import error"
                    Case 6 : result += "Outlook contacts imported successfully!"

                    ' No entry for 157. That code returns Nothing.
                    Case 8 : result += "Weak passphrase:" & vbCrLf & "Passphrase should be mixed case, with at least one digit or punctuation character. Accept anyway?"
                    ' Code 159 is the last entry in group 15. Code 160 starts group 16.
                    Case 9 : result += "Enter Passphrase"
                End Select
            ' Group 16 covers codes 160 to 169, with only 168 unassigned.
            Case 16
                Select Case iO
                    ' Same layout as 134: vbCrLf pairs separate paragraphs, and doubled quotes put
                    ' literal quotes around the extension and path.
                    Case 0 : result += "APY7 creates an empty database to store all encrypted data. The file gets the extension "".apy7""." & vbCrLf & vbCrLf & "-  By clicking YES, you accept the default path:" & vbCrLf & "       ""My Documents\APY7\mydata.apy7""" & vbCrLf & vbCrLf & "-  By clicking NO, you will be asked to specify a custom path and filename."
                    Case 1 : result += "Select a file!"
                    Case 2 : result += "The deleted events will be archived in the archive file (.APA file)."
                    ' Code 163 ends with "including" and has no trailing space, date or
                    ' punctuation.
                    Case 3 : result += "Confirm deletion of all events before and including"
                    Case 4 : result += "No correct email address!"
                    Case 5 : result += "No phone number entered!"
                    Case 6 : result += "Database repaired and compacted!"
                    Case 7 : result += "Help File not found!"

                    ' No entry for 168. That code returns Nothing.
                    Case 9 : result += "records found. Start importing?"
                End Select
            ' Group 17 covers codes 170 to 179. Code 171 is a fragment with no leading or trailing
            ' space.
            Case 17
                Select Case iO
                    Case 0 : result += "File contains no records."
                    Case 1 : result += "in folder"
                    Case 2 : result += "This folder can be deleted first after deleting dependent folders!"
                    Case 3 : result += "Email address not correct"
                    Case 4 : result += "Server Host Name not correct"
                    Case 5 : result += "User Name not correct"
                    Case 6 : result += "Password is needed!"
                    Case 7 : result += "Message Size Limit not correctly defined"
                    ' Code 178 states the zero limit in both words and digits. It is only wording.
                    Case 8 : result += "Message Size Limit must be greater than 0 (zero)"
                    Case 9 : result += "Name already in use."
                End Select
            ' Group 18 covers codes 180 to 189. Codes 184 to 186 are three separate deletion
            ' prompts, each a distinct code.
            Case 18
                Select Case iO
                    Case 0 : result += "Errors encountered during message retrieval. See log."
                    Case 1 : result += "Connection to mailbox unavailable. Retry later."
                    Case 2 : result += "Connection to mailbox failed (retry later). Continue with next mailbox?"
                    Case 3 : result += "To use the email service, at least one profile containing at least one mailbox has to be specified. Define new profile/mailbox(es)?"
                    Case 4 : result += "Are you sure to delete the selected profile and all depending mailboxes (pop3 definitions)?"
                    Case 5 : result += "Are you sure to delete the selected profile?"
                    Case 6 : result += "Are you sure to delete the selected mailbox (pop3 definition)?"
                    Case 7 : result += "Select profile!"
                    Case 8 : result += "Check the mailbox setup! The connection will be closed."
                    Case 9 : result += "Unrecognized Error. The connection will be closed."
                End Select
            ' Group 19 covers codes 190 to 199, and every digit has an entry.
            Case 19
                Select Case iO
                    Case 0 : result += "Program has timed out. Private data have been hidden."
                    Case 1 : result += "Select email address!"
                    ' Codes 192 and 193 end with a colon. A field name appended directly would
                    ' follow with no space.
                    Case 2 : result += "Email address missing or not correct in the following field:"
                    Case 3 : result += "Incorrect entry in the following field:"
                    Case 4 : result += "Out of memory. Message too large for free memory."
                    Case 5 : result += "SMTP parameters missing! Go to Menubar: Mail - Internet Settings (insert Smtp Host Server Name)"
                    Case 6 : result += "Mail filtering rules have been modified. Discard changes?"
                    Case 7 : result += "Are you sure to delete the following attachment:"
                    Case 8 : result += "Cannot find the original message; attachments may be lost."
                    Case 9 : result += "Error: Parsing email unsuccessful."
                End Select
            ' Group 20 covers codes 200 to 209. For example, 206 gives iT 20 and iO 6, "Error #",
            ' the same ending as code 83.
            Case 20
                Select Case iO
                    Case 0 : result += "Increase length of line (character count per line)"
                    Case 1 : result += "Destination folder missing."
                    Case 2 : result += "Email address missing."
                    Case 3 : result += "Email address not correct."
                    Case 4 : result += "System Information Is Unavailable At This Time"
                    Case 5 : result += "Error getting system information."
                    Case 6 : result += "Error #"
                    Case 7 : result += "Sorry out of memory, please close some programs and try again."
                    Case 8 : result += "No attachment file"
                    Case 9 : result += "This profile contains no mailbox. Enter mailbox (POP3) definition now?"
                End Select
            ' Group 21 holds only entries 0 to 3, that is codes 210 to 213.
            Case 21
                Select Case iO
                    Case 0 : result += "Are you sure to delete the listed signature?"
                    Case 1 : result += "Confirm deletion of subfolder. All items will be transferred to the main folder."
                    Case 2 : result += "Root folders (main folders) cannot be deleted."
                    ' Group 21 stops at entry 3, so codes 214 to 219 return Nothing.
                    Case 3 : result += "Search string must contain a minimum of 2 characters!"
                End Select
            ' Group 22 covers codes 220 to 229. It holds file-format messages at 220 to 222 and
            ' field labels at 224 to 229.
            Case 22
                Select Case iO
                    ' Several labels in groups 22 to 24 repeat text already used by codes 53 to
                    ' 67, such as Home, Other, Mobile, Website, Pager and Main. They are distinct
                    ' codes, so editing one text leaves the other code unchanged.
                    Case 0 : result += "The file is a Palm file version 2: the file has to be converted before it can be imported. Check Help: ""Import Palm Desktop Files""."
                    Case 1 : result += "File truncated."
                    Case 2 : result += "Unrecognized file format."
                    Case 3 : result += "?????"
                    Case 4 : result += "Work"
                    Case 5 : result += "Work 2"
                    Case 6 : result += "Home"
                    Case 7 : result += "Home 2"
                    Case 8 : result += "Other"
                    Case 9 : result += "Mobile"
                End Select
            ' Group 23 covers codes 230 to 239. It continues the labels from group 22 without a
            ' gap.
            Case 23
                Select Case iO
                    Case 0 : result += "Mobile 2"
                    Case 1 : result += "Fax (work)"
                    Case 2 : result += "Fax (home)"
                    Case 3 : result += "Fax (other)"
                    Case 4 : result += "E-Mail"
                    Case 5 : result += "E-Mail 2"
                    Case 6 : result += "E-Mail 3"
                    Case 7 : result += "Website"
                    Case 8 : result += "Business Homepage"
                    Case 9 : result += "Personal Homepage"
                End Select
            ' Group 24 covers codes 240 to 249.
            Case 24
                Select Case iO
                    Case 0 : result += "Chat"
                    Case 1 : result += "Chat 2"
                    Case 2 : result += "Pager"
                    Case 3 : result += "Main"

                    ' The blank line above does not mark a gap. Entries 240 to 249 are all
                    ' present.
                    Case 4 : result += "c0179 main"
                    ' The texts for codes 244 to 247 are returned exactly as stored, tokens
                    ' included. This function does no substitution on any text.
                    Case 5 : result += "reserveCom0"
                    Case 6 : result += "reserveCom1"
                    Case 7 : result += "reserveCom2"
                    Case 8 : result += "Confirm deletion of ALL events!"
                    Case 9 : result += "Data can NOT be recovered!"
                End Select
            ' Group 25 covers codes 250 to 259, and every digit has an entry.
            Case 25
                Select Case iO
                    Case 0 : result += "Procedure Allowed Only to Administrator"
                    ' Code 251 also contains a token that is returned as is. Nothing here replaces
                    ' it.
                    Case 1 : result += "You have not c0176 yet. Register now?"
                    ' Codes 252 and 255 share their opening paragraphs but are separate literals.
                    ' A wording change in one does not carry over to the other.
                    Case 2 : result += "This software is free, registering with a valid email address is however encouraged." & vbCrLf & vbCrLf & "Registration serves exclusively statistical purposes and enables us to notify you about software updates." & vbCrLf & vbCrLf & "With our APY7 philosophy we consider it our main mission to protect the privacy of our users." & vbCrLf & "No third party will ever get access to our user's data." & vbCrLf & vbCrLf & "You must be connected to the internet for registering." & vbCrLf & "1. Click on the <Register> button below. The internet browser will open the Dralano registration page." & vbCrLf & "2. Enter your Email Address." & vbCrLf & "2. You will immediately get an email with your Serial Number." & vbCrLf & "3. Paste the Serial Number into the box below and click <OK>."
                    Case 3 : result += "Get a Serial Number"
                    Case 4 : result += "Enter Serial Number"
                    Case 5 : result += "This software is free, registering with a valid email address is however encouraged." & vbCrLf & vbCrLf & "Registration serves exclusively statistical purposes and enables us to notify you about software updates." & vbCrLf & vbCrLf & "With our APY7 philosophy we consider it our main mission to protect the privacy of our users. " & vbCrLf & "No third party will ever get access to our users' data." & vbCrLf & vbCrLf & "1. Click <YES> to be connected to the Dralano website for registering (internet  connection required)." & vbCrLf & "2. Enter your Email Address." & vbCrLf & "2. You will immediately get an email with your Serial Number. Follow the instructions to complete the registration."
                    ' Code 256 is a single literal with no vbCrLf, unlike codes 252 and 255.
                    Case 6 : result += "Personal Information Manager (PIM) software storing information based on record-wise encryption (RWE) in a database (APY7-file). Every single record is encrypted separately using >65k different passwords and highest security encryption algorithms (128-256 bit AES and Blowfish). No plain (decrypted) information will ever be stored on hard disk."
                    Case 7 : result += "The software can be copied and distributed freely, but it may not be modified. Usage of the software is subject to acceptance of and compliance with the End User License Agreement (EULA)."
                    Case 8 : result += "About"
                    Case 9 : result += "Version"
                End Select
            ' Group 26 covers codes 260 to 269. Codes 265 and 267 are single letters, and 265 has
            ' the same text as code 72.
            Case 26
                Select Case iO
                    Case 0 : result += "Database"
                    Case 1 : result += "Folder"
                    Case 2 : result += "Category"
                    Case 3 : result += "Last modified"
                    Case 4 : result += "Date created"
                    Case 5 : result += "W"
                    Case 6 : result += "YEAR"
                    Case 7 : result += "Q"
                    Case 8 : result += "YEAR TO DATE"
                    Case 9 : result += "WEEK"
                End Select
            ' Group 27 covers codes 270 to 279. Codes 271 and 279 differ only in letter case and
            ' are separate codes.
            Case 27
                Select Case iO
                    Case 0 : result += "TOTAL"
                    Case 1 : result += "DAY"
                    Case 2 : result += "Show Private"
                    Case 3 : result += "Hide Private"
                    Case 4 : result += "Restore"
                    Case 5 : result += "Restore To Folder"
                    Case 6 : result += "OK"
                    Case 7 : result += "Backup"
                    Case 8 : result += "Backup To Folder"
                    Case 9 : result += "day"
                End Select
            ' Group 28 covers codes 280 to 289. Codes 280 and 282 hold the same word, so the two
            ' codes return equal strings.
            Case 28
                Select Case iO
                    Case 0 : result += "every"
                    Case 1 : result += "month(s)"
                    Case 2 : result += "every"
                    Case 3 : result += "day(s)"
                    Case 4 : result += "first"
                    Case 5 : result += "second"
                    Case 6 : result += "third"
                    Case 7 : result += "forth"
                    Case 8 : result += "last"
                    Case 9 : result += "Task"
                End Select
            ' Group 29 covers codes 290 to 299. Codes 296 and 349 are both a single hyphen.
            Case 29
                Select Case iO
                    Case 0 : result += "Due Date"
                    Case 1 : result += "Prty"
                    Case 2 : result += "Priv"
                    Case 3 : result += "Note"
                    Case 4 : result += "Category"
                    Case 5 : result += "Exec Date"
                    Case 6 : result += "-"
                    Case 7 : result += "Task description missing!"
                    Case 8 : result += "Product Name"
                    Case 9 : result += "Description"
                End Select
            ' Group 30 covers codes 300 to 309. Code 303 contains a token that is returned as
            ' stored.
            Case 30
                Select Case iO
                    Case 0 : result += "Password"
                    Case 1 : result += "Name"
                    Case 2 : result += "Customer Number"
                    Case 3 : result += "Phone c0179"
                    Case 4 : result += "Police Number"
                    Case 5 : result += "URL"
                    Case 6 : result += "User ID"
                    Case 7 : result += "Login"
                    Case 8 : result += "POP/SMTP Server"
                    Case 9 : result += "Email Address"
                End Select
            ' Group 31 covers codes 310 to 319, and every digit has an entry.
            Case 31
                Select Case iO
                    Case 0 : result += "Bank"
                    Case 1 : result += "Bank Routing Number"
                    Case 2 : result += "Account Holder"
                    Case 3 : result += "Account Number"
                    Case 4 : result += "Address"
                    Case 5 : result += "Other Info"
                    Case 6 : result += "Number"
                    Case 7 : result += "Exp. Date"
                    Case 8 : result += "Security Code"
                    Case 9 : result += "PIN Code"
                End Select
            ' Group 32 covers codes 320 to 329. The blank line after 320 is not a gap, because 321
            ' is defined.
            Case 32
                Select Case iO
                    Case 0 : result += "PIN"

                    Case 1 : result += "c0179"
                    Case 2 : result += "Contact"
                    Case 3 : result += "Organization"
                    Case 4 : result += "Serial Number"
                    Case 5 : result += "Card Name"
                    Case 6 : result += "Card Number"
                    Case 7 : result += "ATM/PIN Code"
                    Case 8 : result += "Place/Date Issued"
                    Case 9 : result += "Phone Number"
                End Select
            ' Group 33 covers codes 330 to 339, with 337 and 338 unassigned.
            Case 33
                Select Case iO
                    Case 0 : result += "Licensed To"
                    Case 1 : result += "Software Key"
                    Case 2 : result += "PUK"
                    Case 3 : result += "Member"
                    Case 4 : result += "Membership Number"
                    Case 5 : result += "Document"
                    Case 6 : result += "c0178"

                    ' No entries for 337 and 338. Both return Nothing, while 339 is defined.
                    Case 9 : result += "Control Code not compliant!"
                End Select
            ' Group 34 covers codes 340 to 349, and every digit has an entry.
            Case 34
                Select Case iO
                    Case 0 : result += "Date"
                    Case 1 : result += "Item"
                    Case 2 : result += "Credit"
                    Case 3 : result += "Debit"
                    Case 4 : result += "Payment"
                    Case 5 : result += "Private"
                    Case 6 : result += "Biz-Partner"
                    Case 7 : result += "Note"
                    Case 8 : result += "Category"
                    Case 9 : result += "-"
                End Select
            ' Group 35 covers codes 350 to 359.
            Case 35
                Select Case iO
                    Case 0 : result += "CREDIT"
                    Case 1 : result += "DEBIT"
                    Case 2 : result += "BALANCE"
                    Case 3 : result += "Public"
                    Case 4 : result += "Contact Info"
                    Case 5 : result += "New category"
                    Case 6 : result += "Rename category"
                    Case 7 : result += "Phone number"
                    ' The doubled quotes produce the text (no leading "+"), with one pair of quote
                    ' marks around the plus sign.
                    Case 8 : result += "(no leading ""+"")"
                    Case 9 : result += "Dial"
                End Select
            ' Group 36 covers codes 360 to 369.
            Case 36
                Select Case iO
                    Case 0 : result += "Enter subject:"
                    Case 1 : result += "Memo"
                    Case 2 : result += "Missing"
                    Case 3 : result += "Description missing!"
                    Case 4 : result += "Rename Budget"
                    Case 5 : result += "WARNING: all items of this budget will be definitively erased! Proceed?"
                    Case 6 : result += "Are you absolutely sure?"
                    Case 7 : result += "You cannot erase the primary budget!"
                    ' This text states a limit of 256 budgets. Nothing in this function enforces
                    ' it; the function only returns the wording.
                    Case 8 : result += "Maximum number of budgets = 256!"
                    Case 9 : result += "You have not entered a subject. Accept anyway?"
                End Select
            ' Group 37 covers codes 370 to 379, and every digit has an entry.
            Case 37
                Select Case iO
                    Case 0 : result += "Custom"
                    Case 1 : result += "N.S."
                    Case 2 : result += "Cash"
                    Case 3 : result += "Bank Transfer"
                    Case 4 : result += "CC Visa"
                    Case 5 : result += "CC Mastercard"
                    Case 6 : result += "CC Amex"
                    Case 7 : result += "CC Other"
                    Case 8 : result += "Check"
                    Case 9 : result += "Prepaid"
                End Select
            ' Group 38 covers codes 380 to 389, with 388 unassigned.
            Case 38
                Select Case iO
                    Case 0 : result += "Bankomat"
                    Case 1 : result += "Maximum number of items reached."
                    Case 2 : result += "All"
                    Case 3 : result += "Address"
                    Case 4 : result += "Save as"
                    Case 5 : result += "Anniversary"
                    ' Code 386 uses single vbCrLf breaks, so its three lines follow one another
                    ' with no empty line. The two numbered items keep their leading spaces.
                    Case 6 : result += "End Date will be recalculated from given data:" & vbCrLf & "  1. interval between occurrencies" & vbCrLf & "  2. number of occurrencies"
                    Case 7 : result += "contacts in"
                    ' No entry for 388. That code returns Nothing, while 389 is defined.
                    Case 9 : result += "Password recognition error"
                End Select
            ' Group 39 covers codes 390 to 399.
            Case 39
                Select Case iO
                    Case 0 : result += "If the main password/passphrase has been changed recently, try to enter the old (previous) password/passphrase:"
                    Case 1 : result += "The correction has been succesful. The new password will be accepted at the next database access."
                    ' Codes 392 to 396 keep a leading space in their text. As with 111, the space
                    ' is returned as part of the label.
                    Case 2 : result += " MISCELLANEOUS"
                    Case 3 : result += " PERSONAL"
                    Case 4 : result += " PRODUCTS"
                    Case 5 : result += " ECONOMY"
                    Case 6 : result += " INTERNET"
                    Case 7 : result += "default"
                    Case 8 : result += "Web Login"
                    Case 9 : result += "Email Accounts"
                End Select
            ' Group 40 covers codes 400 to 409, and every digit has an entry.
            Case 40
                Select Case iO
                    Case 0 : result += "ISP Accounts"
                    Case 1 : result += "FTP Servers"
                    Case 2 : result += "Bank Accounts"
                    Case 3 : result += "Online Banking"
                    Case 4 : result += "Credit Cards"
                    Case 5 : result += "ATM/PIN Cards"
                    Case 6 : result += "Serial Numbers"
                    Case 7 : result += "Software Keys"
                    Case 8 : result += "Mobile Phone SIM"
                    Case 9 : result += "Documents/Data"
                End Select
            ' Group 41 covers codes 410 to 419.
            Case 41
                Select Case iO
                    Case 0 : result += "Membership"
                    Case 1 : result += "Insurance"
                    Case 2 : result += "Other"
                    Case 3 : result += "E-Commerce"
                    Case 4 : result += "Duplicates not allowed!"
                    Case 5 : result += "The category contains other elements and cannot be deleted."
                    Case 6 : result += "Confirm deletion of category."
                    Case 7 : result += "CATEGORIES"
                    Case 8 : result += "Single Line Text"
                    Case 9 : result += "Hidden"
                End Select
            ' Group 42 is the last group and covers codes 420 to 429. Code 430 gives iT 43, which
            ' no Case matches, so it returns Nothing.
            Case 42
                Select Case iO
                    Case 0 : result += "Multiline"
                    Case 1 : result += "Open APY7-File to convert into new format"
                    Case 2 : result += "Database not found"
                    Case 3 : result += "File not readable (wrong format)."
                    Case 4 : result += "The file contains already imported records. Replace these data?"
                    ' Code 425 separates its two paragraphs with a double vbCrLf, and code 429
                    ' below uses the same layout.
                    Case 5 : result += "The content of the database has to be converteded into a new database format. The old database with the extension "".apy7"" will not be modified. The new one will receive the extension "".apy7""." & vbCrLf & vbCrLf & "Start with the conversion procedure?"
                    Case 6 : result += "The conversion procedure has been aborted."
                    Case 7 : result += "All Categories"
                    Case 8 : result += "All Calendars"
                    Case 9 : result += "The content of the database has to be converteded into a new database format. To convert the file, download the conversion module from the website (www.dralano.example)." & vbCrLf & vbCrLf & "Connect to the website now?"
                End Select
        End Select
        ' Either a defined text, or Nothing when no Case matched. "" is only ever returned by the
        ' guard for codes below 1.
        Return result
    End Function

End Module
