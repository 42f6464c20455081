using System;
using System.IO;
using System.Windows.Forms;

namespace x9View
{
    /// <summary>
    /// The LogType enumerated type defines destinations
    /// for log messages.
    /// </summary>
    public enum LogType
    {
        /// <summary>
        /// No logging.
        /// </summary>
        Null,
        /// <summary>
        /// The debug event logging system.
        /// </summary>
        Debug,
        /// <summary>
        /// A log file.
        /// </summary>
        File
    }
    /// <summary>
    /// The x9LogMessageType enumerated type defines
    /// log categories.
    /// </summary>
    public enum x9LogMessageType
    {
        /// <summary>
        /// No category.
        /// </summary>
        None,
        /// <summary>
        /// Parsing messages.
        /// </summary>
        Parse,
        /// <summary>
        /// Logic checking messages.
        /// </summary>
        Analyze
    }
    /// <summary>
    /// The LogMessage enumerated type defines each message supported in the event logging facility.
    /// </summary>
    public enum LogMessage
    {
        /// <summary>
        /// No message.
        /// </summary>
        None,
        /// <summary>
        /// Unexpected data was detected.
        /// </summary>
        UnexpectedData,
        /// <summary>
        /// An unsupported record type was encountered.
        /// </summary>
        UnsupportedRecordType,
        /// <summary>
        /// End of the file was reached when more data was expected.
        /// </summary>
        EOF,
        /// <summary>
        /// The required record was not found in the file.
        /// </summary>
        MissingRecord,
        /// <summary>
        /// Records in the file are out of order.
        /// </summary>
        OutOfOrder,
        /// <summary>
        /// The box sequence number was incorrect.
        /// </summary>
        InvalidBox,
        /// <summary>
        /// The file type does not conform to the X9.37 2003 standard.
        /// </summary>
        Nonconforming,
        /// <summary>
        /// The specified file could not be found.
        /// </summary>
        FileDoesNotExist,
        /// <summary>
        /// The specified file length is invalid or does not meet the standard requirements.
        /// </summary>
        InvalidFileLength,
        /// <summary>
        /// Access to the file was denied.
        /// </summary>
        AccessDenied,
        /// <summary>
        /// The specified file path is invalid.
        /// </summary>
        InvalidPath,
        /// <summary>
        /// The length of a record is larger than specified in the header record.
        /// </summary>
        InvalidLength,
        /// <summary>
        /// The data type is incorrect.
        /// </summary>
        IncorrectDataType,
        /// <summary>
        /// The routing number failed justification validation.
        /// </summary>
        BadJustification,
        /// <summary>
        /// The length of the record is incorrect.
        /// </summary>
        BadRecordLength,
        /// <summary>
        /// The type of data is not one of the supported field types.
        /// </summary>
        BadAFS1,
        /// <summary>
        /// The item's ABA number must match the ABA number in the file.
        /// </summary>
        MatchingRoutingNumbers,
        /// <summary>
        /// The item's type must match the return reason field in the file.
        /// </summary>
        MatchingReturnReasons,
        /// <summary>
        /// The item's ABA number must match the ABA number in the file.
        /// </summary>
        MatchingRoutingNumbers2,
        /// <summary>
        /// The routing number was missing or blank.
        /// </summary>
        RoutingNumberBlank,
        /// <summary>
        /// The routing number was not blank.
        /// </summary>
        RoutingNumberNonBlank,
        /// <summary>
        /// The item indicates it is a credit, but it is not the only item in the bundle.
        /// </summary>
        OneCreditItem,
        /// <summary>
        /// The account amount does not match the other file field.
        /// </summary>
        AccountTotal,
        /// <summary>
        /// The field contains an invalid code value.
        /// </summary>
        BadCollectionTypeIndicator,
        /// <summary>
        /// The destination does not match the value in the other file field.
        /// </summary>
        BadDestination,
        /// <summary>
        /// The ECE does not match the value in the other file field.
        /// </summary>
        BadECE,
        /// <summary>
        /// The bundle sequence number was incorrect.
        /// </summary>
        BadBundleSequence,
        /// <summary>
        /// The file has too many items for its type.
        /// </summary>
        TooManyItems,
        /// <summary>
        /// The field does not contain the requested value.
        /// </summary>
        RecordTypeIndicator,
        /// <summary>
        /// The field does not contain the requested value.
        /// </summary>
        WorkTypeIndicator,
        /// <summary>
        /// The destination in a cash letter record does not match the value in the block 01 record.
        /// </summary>
        BadDestinationCL,
        /// <summary>
        /// The file does not meet the specified requirements.
        /// </summary>
        BadStandardLevel,
        /// <summary>
        /// There are too many cash letters.
        /// </summary>
        TooManyCashLetters,
        /// <summary>
        /// Too many items in the cash letter.
        /// </summary>
        TooManyItems2,
        /// <summary>
        /// Invalid routing number.
        /// </summary>
        InvalidRoutingNumber,
        /// <summary>
        /// Invalid characters were encountered.
        /// </summary>
        InvalidCharacter,
        /// <summary>
        /// Invalid check digit was encountered.
        /// </summary>
        BadCheckDigit,
        /// <summary>
        /// The image was too small.
        /// </summary>
        ImageLengthZero,
        /// <summary>
        /// The item failed modulo 10 check.
        /// </summary>
        ModCheck,
        /// <summary>
        /// The bundle count was incorrect.
        /// </summary>
        CalculatedValue_BundlesInBox,
        /// <summary>
        /// The number of records stated in the control record doesn't match the actual number of records.
        /// </summary>
        CalculatedValue_RecordsInFile,
        /// <summary>
        /// The file total amount is different from the total calculated from the data.
        /// </summary>
        CalculatedValue_TotalAmountInFile,
        /// <summary>
        /// The item count is not the same as the sum of the numbers stated in the control records in the file.
        /// </summary>
        CalculatedValue_ItemsInFile,
        /// <summary>
        /// The number of cash letters does not match the count calculated from actual cash letter records.
        /// </summary>
        CalculatedValue_CashLettersInFile,
        /// <summary>
        /// The file debit amount is different from the total calculated from the data.
        /// </summary>
        CalculatedValue_DebitAmountInFile,
        /// <summary>
        /// The file credit amount is different from the total calculated from the data.
        /// </summary>
        CalculatedValue_CreditAmountInFile,
        /// <summary>
        /// The bundle item count is different from the count calculated from the data.
        /// </summary>
        CalculatedValue_ItemsInBundle,
        /// <summary>
        /// The bundle credit count is different from the count calculated from the data.
        /// </summary>
        CalculatedValue_CreditItemsInBundle,
        /// <summary>
        /// The bundle debit count is different from the count calculated from the data.
        /// </summary>
        CalculatedValue_DebitItemsInBundle,
        /// <summary>
        /// The bundle total amount is different from the total calculated from the data.
        /// </summary>
        CalculatedValue_TotalAmountInBundle,
        /// <summary>
        /// The bundle credit amount is different from the total calculated from the data.
        /// </summary>
        CalculatedValue_CreditAmountInBundle,
        /// <summary>
        /// The bundle debit amount is different from the total calculated from the data.
        /// </summary>
        CalculatedValue_DebitAmountInBundle,
        /// <summary>
        /// The sum of the images in the bundle does not match the value in the bundle control record.
        /// </summary>
        CalculatedValue_ImagesInBundle,
        /// <summary>
        /// The MICR amount in the source document records does not match the value in the bundle control record.
        /// </summary>
        CalculatedValue_MICRAmountInBundle,
        /// <summary>
        /// The stated number of bundles in the cash letter does not match the count of Type 20 records encountered.
        /// </summary>
        CalculatedValue_BundlesInCashLetter,
        /// <summary>
        /// The stated number of items in the cash letter does not match the count of Type 25 records encountered.
        /// </summary>
        CalculatedValue_ItemsInCashLetter,
        /// <summary>
        /// The stated number of images in the cash letter does not match the count of Type 31-34 records encountered.
        /// </summary>
        CalculatedValue_ImagesInCashLetter,
        /// <summary>
        /// The stated total amount in the cash letter does not match the calculated value.
        /// </summary>
        CalculatedValue_TotalAmountInCashLetter,
        /// <summary>
        /// The sum of the debit items in the cash letter does not match the control record value in the cash letter.
        /// </summary>
        CalculatedValue_DebitItemsInCashLetter,
        /// <summary>
        /// The sum of the debit amounts in the cash letter does not match the control record value in the cash letter.
        /// </summary>
        CalculatedValue_DebitAmountInCashLetter,
        /// <summary>
        /// The sum of the credit items in the cash letter does not match the control record value in the cash letter.
        /// </summary>
        CalculatedValue_CreditItemsInCashLetter,
        /// <summary>
        /// The sum of the credit amounts in the cash letter does not match the control record value in the cash letter.
        /// </summary>
        CalculatedValue_CreditAmountInCashLetter,
        /// <summary>
        /// The calculated count of addendum records does not match the value stated in the item detail and image view detail records.
        /// </summary>
        CalculatedValue_AddendumsIn25,
        /// <summary>
        /// The calculated count of addendum records does not match the value stated in the item detail and image view detail records.
        /// </summary>
        CalculatedValue_AddendumsIn31,
        /// <summary>
        /// The codepage is invalid for this file.
        /// </summary>
        InvalidCodepage,
        /// <summary>
        /// The byte order is invalid for this file.
        /// </summary>
        InvalidByteOrder,
        /// <summary>
        /// The field does not contain the requested value.
        /// </summary>
        CollectionType,
        /// <summary>
        /// The collection type field does not match the value in the file.
        /// </summary>
        BundleCollectionType,
        /// <summary>
        /// The destination field does not match the value in the file.
        /// </summary>
        MismatchedDest,
        /// <summary>
        /// The ECE field does not match the value in the file.
        /// </summary>
        MismatchedECE,
        /// <summary>
        /// The file contains an invalid record type number.
        /// </summary>
        InvalidRecord,
        /// <summary>
        /// The file contains an invalid document type code.
        /// </summary>
        InvalidDocType,
        /// <summary>
        /// The field contains non-unique data across the file.
        /// </summary>
        NonUniqueID,
        /// <summary>
        /// The file contains an invalid record type indicator.
        /// </summary>
        BadRecord,
        /// <summary>
        /// The field contains non-unique data across the file.
        /// </summary>
        NonUniqueBundleID,
        /// <summary>
        /// The field contains non-unique data across the file.
        /// </summary>
        NonUniqueIDSeq,
        /// <summary>
        /// The field does not contain a valid value.
        /// </summary>
        OutOfRange,
        /// <summary>
        /// The file contains an invalid collection type code.
        /// </summary>
        BadCollectionType,
        /// <summary>
        /// The ABA number does not match the value stated in the file.
        /// </summary>
        MismatchedRoutingNumber,
        /// <summary>
        /// The date field contains an invalid value.
        /// </summary>
        InvalidDate,
        /// <summary>
        /// The record is missing a valid indicator in the field.
        /// </summary>
        CashLetterRecordTypeIndicator,
        /// <summary>
        /// The field does not contain the requested value.
        /// </summary>
        DocumentationType,
        /// <summary>
        /// The credit/debit indicator does not match the the type of the item.
        /// </summary>
        ReturnsIndicator,
        /// <summary>
        /// The document indicator does not match the type of the image view.
        /// </summary>
        MismatchedDocType,
        /// <summary>
        /// The field contains an invalid EPC detail.
        /// </summary>
        InvalidEPC,
        /// <summary>
        /// The item sequence number is invalid.
        /// </summary>
        BadItemSequenceNumber,
        /// <summary>
        /// No valid check data record was found for a back image.
        /// </summary>
        No26or28,
        /// <summary>
        /// No valid image data record was found.
        /// </summary>
        NoImageData,
        /// <summary>
        /// An unexpected record type was found for an image.
        /// </summary>
        DataPresent,
        /// <summary>
        /// No valid image data record (record type 32 or record type 35) was found for a back image.
        /// </summary>
        No32or35,
        /// <summary>
        /// The date does not match the requested value.
        /// </summary>
        BadDate,
        /// <summary>
        /// The return reason code is invalid.
        /// </summary>
        InvalidReturnReason,
        /// <summary>
        /// The documentation type does not match the value in the file.
        /// </summary>
        BadDocType,
        /// <summary>
        /// The field does not contain the expected value.
        /// </summary>
        BadCashLetterType,
        /// <summary>
        /// There are too many images in the file for this type.
        /// </summary>
        TooMuchImageData,
        /// <summary>
        /// Too many bundles were found in the file.
        /// </summary>
        TooManyBundles,
        /// <summary>
        /// The truncation indicator does not contain the expected value.
        /// </summary>
        TruncationIndicator,
        /// <summary>
        /// The forward/return reason indicator does not match the value in the file.
        /// </summary>
        MismatchedReturnReasons,
        /// <summary>
        /// Truncation indicators were found in the file.
        /// </summary>
        HasTruncationIndicators,
        /// <summary>
        /// This indicator is missing.
        /// </summary>
        MissingUCDIndicator,
        /// <summary>
        /// Unbundled items are missing images.
        /// </summary>
        MissingImages,
        /// <summary>
        /// Fedwire cash letter ECE institution must match item sequence number ECE institution
        /// </summary>
        R52_MismatchedECE,
        /// <summary>
        /// Fedwire business date must match the business day of Item Sequence Number
        /// </summary>
        R52_MismatchedBusinessDate,
        /// <summary>
        /// A message that should be displayed in a pick list.
        /// </summary>
        PickListMessage,
    };
    /// <summary>
    /// The eObjectState enumerated type defines levels of thresholds in file-level messages.
    /// </summary>
    public enum eObjectState
    {
        /// <summary>
        /// No state.
        /// </summary>
        Undefined,
        /// <summary>
        /// Valid file status.
        /// </summary>
        Valid,
        /// <summary>
        /// Warning file status.
        /// </summary>
        Warning,
        /// <summary>
        /// Error file status.
        /// </summary>
        Error
    };

}
