using System;

namespace x9View
{
	public delegate eObjectState AnalyzeDelegate(String s);


  /// <summary>
  /// The high bits match the Win32 generic access rights and can be OR-ed, for example Read |
  /// Write.
  /// </summary>
  [Flags]
  public enum AccessRights : uint
  {
    // There are more access rights that aren't listed here, but these are
    // the most commonly used.
    Read = 0x80000000,
    Write = 0x40000000,
    Execute = 0x20000000,
    All = 0x10000000
  }

  public enum ByteOrder
  {
    Undefined = 0,
    Little = 1, // LSB0
    Big = 2     // MSB0
  }

  public enum CheckSide
  {
    None = 0,
    Front = 1,
    Back = 2
  }

  public enum CodePage
  {
    Undefined = 0,
    ASCII = 1,
    EBCDIC = 2
  }

  /// <summary>
  /// These are ordinal values for the Win32 CreateFile disposition argument, so pass exactly one
  /// and never OR two together.
  /// </summary>
  [Flags]
  public enum CreationDisposition : uint
  {
    CreateNew = 1,
    CreateAlways = 2,
    OpenExisting = 3,
    OpenAlways = 4,
    TruncateExisting = 5
  }

  /// <summary>
  /// Error is zero, so an unset ErrorLevel defaults to Error.
  /// </summary>
  public enum ErrorLevel
  {
    Error = 0,
    Warning,
    Ignore
  }

  [Flags]
  public enum FileAttribute : uint
  {
    Normal = 0x00000080,
    // There are more file attributes that aren't listed here, but these 
    // are the most commonly used.
  }


  public enum JustificationFieldType
  {
    None = 0,
    DepositAccountNumber,
    ItemSequenceNumber
  }

  public enum JustifyType
  {
    None = 0,
    RightJustifyZeroFilled,
    LeftJustifyBlankFilled,
    RightJustifyBlankFilled
  }
}
