using System;

namespace x9View
{
    /// <summary>
    /// The StandardsVersion enumerated type defines the X9 standard supported.
    /// </summary>
    public enum StandardsVersion
    {
        /// <summary>
        /// The specified standard is not supported.
        /// </summary>
        Unsupported = 0,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2003,
        /// normal version.
        /// </summary>
        Normal_937 = 1,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2007,
        /// Tri-Canadian version.
        /// </summary>
        Canadian_180 = 2,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2003,
        /// Tri-Canadian version
        /// </summary>
        Normal_180 = 3,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2003,
        /// Wachovia version.
        /// </summary>
        Wachovia_937_with61 = 4,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2007,
        /// Wachovia version.
        /// </summary>
        Wachovia_937_without61 = 5,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2007,
        /// UCD version.
        /// </summary>
        UCD = 6,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2007,
        /// FRB UCD version.
        /// </summary>
        UCD_FRB = 7,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2007,
        /// Viewpointe UCD version.
        /// </summary>
        UCD_Viewpointe = 8,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2007,
        /// Endpoint UCD version.
        /// </summary>
        UCD_Endpoint = 9,
        /// <summary>
        /// The file conforms to X9.37 standard as it existed in 2007,
        /// SVPCO UCD version.
        /// </summary>
        UCD_SVPCO = 10,
        /// <summary>
        /// The number of supported standards.
        /// </summary>
        Count = 11
    };
    /// <summary>
    /// The ValidationCriteria enumerated type defines
    /// whether a field may be required or optionally present.
    /// </summary>
    public enum ValidationCriteria
    {
        /// <summary>
        /// The field must not be present in the file or type.
        /// </summary>
        None,
        /// <summary>
        /// The field must match the format requirements if it is present in the file or type,
        /// but the field need not be present.
        /// </summary>
        RequiredIfPresent,
        /// <summary>
        /// The field must be present and match format requirements.
        /// </summary>
        Required,
        /// <summary>
        /// The field should present and match format requirements, but is optional.
        /// </summary>
        WarnIfNotPresent
    };

    /// <summary>
    /// The Record00Field enumerated type indicates
    /// the position of data in the standard Type 00 record as defined
    /// in ANSI X9.37.
    /// </summary>
    public enum Record00Field
    {
        /// <summary>
        /// Starting position in the record of the record type field.
        /// </summary>
        RecordType = 0
    };
}
