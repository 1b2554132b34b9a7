Imports GWSDTACommon
''' <summary>
''' Code is paired with CompanyCode, and SupportTypeCode with SupportTypeCompanyCode.
''' </summary>
Class MediaLink
    ''' <summary>
    ''' Reference to the Media Link in GACDTA service
    ''' e.g. "0:3,0:43"
    ''' </summary>
    Public DTA_Id As String

    ''' <summary>
    '''  Company in the media, e.g. of the activity, the price category, the product
    ''' </summary>
    Public CompanyCode As String
    Public Code As String

    ''' <summary>
    ''' media: Type of the media
    ''' </summary>
    Public MediaType As GWSDTACommon.TicketMediaTypeEnum

    ''' <summary>
    ''' Company of the media type
    ''' </summary>
    Public SupportTypeCompanyCode As String
    Public SupportTypeCode As String
End Class
''' <summary>
''' One ticket linked to another, with its link flags. The quantity is a Short, so it cannot
''' exceed 32767.
''' </summary>
Friend Class LinkedTicket
    Public Ltick As New GData.GTicket
    Public Loptional As GData.GDeclaration.ELinkTicketType
    Public onePrinting As New GBasic.GBBoolean
    Public Freelinked As New GBasic.GBBoolean
    Public qtydeducted As New GBasic.GBBoolean
    Public moreInfolink As New GBasic.GBBoolean
    Public supportUsed As New GBasic.GBBoolean
    Public quantity As Short
End Class
''' <summary>
''' A product together with the consumer and price category codes it is recorded under.
''' </summary>
Class DepositProd
    Public Prod As GWSDTACommon.Product
    Public Consumer As String
    Public PriceCat As String
End Class
