''' <summary>
''' The records that requests and results carry, with the fields of the matching Com* classes.
''' </summary>
Public Class handrecord
    ''' <summary>
    ''' Nearly every field in these records is text, counts and numbers included, so nothing is
    ''' parsed here and values keep the exact form the sender gave. sectionNumber together with
    ''' board identifies the board a record is about.
    ''' </summary>
    Public Property sectionNumber As String
    Public Property board As String
    ''' <summary>
    ''' The sixteen holdings are four seats times four suits, and each is one string. The example
    ''' program passes ranks such as AKQ or J109, so a seat's four strings add up to its thirteen
    ''' cards.
    ''' </summary>
    Public Property northSpades As String
    Public Property northHearts As String
    Public Property northDiamonds As String
    Public Property northClubs As String
    Public Property eastSpades As String
    Public Property eastHearts As String
    Public Property eastDiamonds As String
    Public Property eastClubs As String
    Public Property southSpades As String
    Public Property southHearts As String
    Public Property southDiamonds As String
    Public Property southClubs As String
    Public Property westSpades As String
    Public Property westHearts As String
    Public Property westDiamonds As String
    Public Property westClubs As String
End Class

Public Class boardanalysis
    Public Property sectionNumber As String
    Public Property board As String
    ''' <summary>
    ''' Each seat has six strings: notrump, the four suits and Hcp. All are kept as text and never
    ''' parsed here.
    ''' </summary>
    Public Property northNotrump As String
    Public Property northSpades As String
    Public Property northHearts As String
    Public Property northDiamonds As String
    Public Property northClubs As String
    Public Property northHcp As String
    Public Property eastNotrump As String
    Public Property eastSpades As String
    Public Property eastHearts As String
    Public Property eastDiamonds As String
    Public Property eastClubs As String
    Public Property eastHcp As String
    Public Property southNotrump As String
    Public Property southSpades As String
    Public Property southHearts As String
    Public Property southDiamonds As String
    Public Property southClubs As String
    Public Property southHcp As String
    Public Property westNotrump As String
    Public Property westSpades As String
    Public Property westHearts As String
    Public Property westDiamonds As String
    Public Property westClubs As String
    Public Property westHcp As String
End Class

Public Class movement
    ''' <summary>
    ''' One row per pair and round, giving where the pair sits and which pair it meets. boards is a
    ''' single string, not a list.
    ''' </summary>
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property pairDirection As String
    Public Property round As String
    Public Property opponentPairNumber As String
    Public Property opponentPairDirection As String
    Public Property table As String
    Public Property direction As String
    Public Property boards As String
End Class

Public Class player
    ''' <summary>
    ''' pairNumber and playerNumber together tell apart the players of one pair. The example program
    ''' numbers the two players of pair 1 as 1 and 2.
    ''' </summary>
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property playerNumber As String
    Public Property direction As String
    Public Property memberNumber As String
    Public Property playerName As String
End Class

''' <summary>
''' Adds separate first and last names alongside the inherited playerName. Nothing here keeps the
''' three consistent.
''' </summary>
Public Class OnlinePlayer
    Inherits player
    Public Property firstName As String
    Public Property lastName As String
End Class

Public Class section
    Public Property sectionNumber As String
    Public Property sectionLetter As String
    Public Property scoringGroup As String
    Public Property winners As String
    Public Property scoringMethodID As String
End Class

Public Class ranking
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property direction As String
    Public Property rankNumber As String
    Public Property result As String
End Class

Public Class tdcall
    Public Property sectionNumber As String
    Public Property round As String
    Public Property table As String
    Public Property time As String
End Class

Public Class boardresult
    Public Property scoreId As String
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property direction As String
    Public Property board As String
    Public Property round As String
    Public Property contractLevel As String
    Public Property contractTrump As String
    Public Property contractDoubleRedouble As String
    Public Property tricks As String
    Public Property declarer As String
    Public Property leadcard As String
    Public Property score As String
    Public Property directionPlayed As String
    Public Property result As String
    Public Property unusualScore As String
End Class

''' <summary>
''' Shares the board key, result and unusualScore with boardresult but has no scoreId, contract,
''' tricks, declarer, lead or score. BoardResultsUpdaterRequest.boardresults may hold either kind,
''' so the scoreId field is what sets them apart.
''' </summary>
Public Class BoardPercentage
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property direction As String
    Public Property board As String
    Public Property result As String
    Public Property unusualScore As String
End Class

''' <summary>
''' The brackets are needed because Event is a Visual Basic keyword. Unlike the records above,
''' EventType, Status and ProcessingFee are Integers.
''' </summary>
Public Class [Event]
    Public Property Guid As String
    Public Property Name As String
    Public Property StartTime As String
    Public Property EventType As Integer
    Public Property Status As Integer
    Public Property SessionInternalId As String
    Public Property ProcessingFee As Integer
End Class
