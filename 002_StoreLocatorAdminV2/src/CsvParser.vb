Public Class CsvParser
    ''' <summary>
    ''' Returns the fields in order. Empty input gives one empty field, and a malformed line (quote
    ''' inside an unquoted field, unclosed quote, text after a closing quote) gives an empty list.
    ''' </summary>
    Public Shared Function CSVParser(ByVal strInputString As String) As ArrayList
        'variable declarations
        'index varible for string
        Dim iStr As Integer = 0
        'string variable to hold characters encountered
        Dim strElem As New System.Text.StringBuilder()
        'parsed csv, this list will keep track of elements in a record
        Dim alParsedCsv As New ArrayList
        'length of input string
        Dim iLen As Integer = strInputString.Length
        'varible which will point to next row in Transition table
        'it is the value from previous run
        Dim iCurrState As Integer = 0
        'Transition table
        Dim arrTransitionTable()() As Integer = New Integer(9)() {}
        'input charcter set
        '       [quote, ",", other character, end]
        'State0[2, 0, 1, 5]
        arrTransitionTable(0) = New Integer() {2, 0, 1, 5}
        'State1[6, 0, 1, 5]
        arrTransitionTable(1) = New Integer() {6, 0, 1, 5}
        'State2[ 4, 3, 3, 6]
        arrTransitionTable(2) = New Integer() {4, 3, 3, 6}
        'State3[4, 3, 3, 6]

        arrTransitionTable(3) = New Integer() {4, 3, 3, 6}
        'State4[2, 8, 6, 7]

        arrTransitionTable(4) = New Integer() {2, 8, 6, 7}
        'Dead States
        'State5[5, 5, 5, 5]
        'STate6[6, 6, 6, 6]
        'State7[5, 5, 5, 5]
        'State8[0,0,0,0]
        arrTransitionTable(5) = New Integer() {5, 5, 5, 5}
        ' State 6 is the error sink: every input keeps it there, and PerformAction clears the list
        ' on each step, so fields gathered before the error are dropped.
        arrTransitionTable(6) = New Integer() {6, 6, 6, 6}
        arrTransitionTable(7) = New Integer() {5, 5, 5, 5}
        ' State 8 is a comma after a closing quote; like the comma state it goes back to 0.
        arrTransitionTable(8) = New Integer() {0, 0, 0, 0}


        'Loop through input string character by character
        'iLen is the size of string
        Do While iStr < iLen
            'Get the next state from the transition table based on input charcter
            'and current state
            'GetInputID(char chrInput) based on current state
            iCurrState = arrTransitionTable(iCurrState)(GetInputID(strInputString.Substring(iStr, 1)))
            'Perform actions for the state
            'state string in character by character
            'actions: 1. add ',' after field/record
            '2. add to feild to a record
            'iStr selects next element of string
            'repetitive code performing current metioned action
            PerformAction(iCurrState, strInputString.Substring(iStr, 1), strElem, alParsedCsv)
            iStr += 1
        Loop
        'Loop ends when the whole string has been read
        'Last action to be performed (Add last feild to a record)
        iCurrState = arrTransitionTable(iCurrState)(3)
        ' The end input leads only to states 5, 6 or 7, none of which appends, so ChrW(0) never
        ' enters a field.
        PerformAction(iCurrState, ChrW(0), strElem, alParsedCsv)
        Return alParsedCsv
    End Function

    ''' <summary>
    ''' The returned ids are the columns of the transition table; column 3 (end) is used only after
    ''' the loop.
    ''' </summary>
    Private Shared Function GetInputID(ByVal chrInput As Char) As Integer
        'the relative position of the character in the transition table
        'return appropriate input ID
        If chrInput = """" Then
            Return 0
        ElseIf chrInput = "," Then
            Return 1
        Else
            Return 2
        End If
    End Function

    'Perform all actions with input
    Private Shared Sub PerformAction(ByRef intCurrState As Integer, ByVal chrInputChar As Char, ByRef strElem As System.Text.StringBuilder, ByRef alParsedCsv As ArrayList)

        Dim strTemp As String = Nothing
        Select Case intCurrState
            Case 0
                'Add ',' after field/record
                strTemp = strElem.ToString
                alParsedCsv.Add(strTemp)
                ' strElem is ByRef, so the caller's builder is replaced; without that, the next
                ' field would continue the old text.
                strElem = New System.Text.StringBuilder
            ' State 4 appends the quote it just read. A following quote (back to state 2) keeps it
            ' as one literal quote, while a comma or the end (states 8, 7) strips it as the
            ' closing quote: "a""b" gives a"b.
            Case 1, 3, 4
                'Add to feild to a record
                strElem.Append(chrInputChar)
            Case 5
                'Add last feild to a record
                strTemp = strElem.ToString
                alParsedCsv.Add(strTemp)
            Case 6
                'clear all feilds from record
                alParsedCsv.Clear()
            Case 7
                'remove last string element (character '"') from record
                strElem.Remove(strElem.Length - 1, 1)
                strTemp = strElem.ToString
                alParsedCsv.Add(strTemp)
                strElem = New System.Text.StringBuilder
                ' intCurrState is ByRef, so this also sets the caller's state.
                intCurrState = 5
            Case 8
                strElem.Remove(strElem.Length - 1, 1)
                strTemp = strElem.ToString
                alParsedCsv.Add(strTemp)
                strElem = New System.Text.StringBuilder
                intCurrState = 0
        End Select


    End Sub


End Class
