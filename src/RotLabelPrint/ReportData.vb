''' <summary>
''' The kinds of barcode that the reporting screen takes.
''' </summary>
Public Enum TYPEBARCODE
    BOX
    PAL
    ROLL
    ROll_PAL
    SHRED
End Enum

''' <summary>
''' A scanned barcode, type.work order.quantity. Setting dotLocation, the index of the dot after the
''' work order, splits allBarcode into its parts.
''' </summary>
Public Class ScannedBarcode
    Public allBarcode As String
    Public moNumber As String
    Public qntyInBOX As Object
    Public qntyInNotFinishedPallet As Object
    Public boxesInPallet As Integer
    Public productNumber As String
    Public productName As String
    Private _dotLocation As Integer

    Public Property dotLocation As Integer
        Get
            Return _dotLocation
        End Get
        Set(value As Integer)
            _dotLocation = value
            If value < 0 Then Return
            moNumber = allBarcode.Substring(2, value - 2)
            qntyInBOX = allBarcode.Substring(value + 1)
            qntyInNotFinishedPallet = qntyInBOX
        End Set
    End Property

    ''' <summary>
    ''' A pallet is known by its whole barcode.
    ''' </summary>
    Public ReadOnly Property palletBarcode As String
        Get
            Return allBarcode
        End Get
    End Property
End Class

''' <summary>
''' The fields of a pallet label, in the order of the label file's header.
''' </summary>
Public Class PalleteLabel
    Public name1, name2, name3, productNumber, ProductName, ProductEName, moNumber, labelCopies As String
    Public totalBoxes, palleteQnty As Object
    Public qntyInBox, rowsInBox, WEIGHT, LENGTH As Double
    Public qntyInRow, WIDTH, THICK, GRAVITY As String
    Public time, barcodeDate, fixedDate, stars, shift, customerItemNumber, customerName As String
    Public PLUSBOX, machineCode, workerNameForLabel As String
    Public isHebrew, isCustomer, inProgressPallet As Boolean
End Class

''' <summary>
''' The report time that a manager chose instead of the live clock.
''' </summary>
Public Class ReportDateTime
    Public isUserDateTime As Boolean
    Public inputDateTime As Date
    Public inputShift As String
End Class
