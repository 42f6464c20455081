using System;
using System.ComponentModel;

namespace x9View
{
    /// <summary>
    /// The ShareMode enumerated type defines options for shared access to a memory-mapped file or view.
    /// </summary>
    [FlagsAttribute]
    public enum ShareMode : uint
    {
        /// <summary>
        /// Allows subsequent open operations on a memory-mapped file to request read access.
        /// </summary>
        Read = 0x00000001,
        /// <summary>
        /// Allows subsequent open operations on a memory-mapped file to request write access.
        /// </summary>
        Write = 0x00000002,
        /// <summary>
        /// Allows subsequent open operations on a memory-mapped file to request delete access.
        /// </summary>
        Delete = 0x00000004
    }
    /// <summary>
    /// The MapAccess enumerated type defines access to a file mapping object.
    /// These constants may be combined according to the file-mapping types specified during a call to the CreateFileMapping function,
    /// the alternative file-mapping functions, or the MapViewOfFile and other mapping functions.
    /// These constants may allow read access, allow write access, allow copy-on-write access, allow 
    /// read and write access to the file via calls to file I/O functions, or allow execute access to a file. 
    /// This parameter also determines the type of access that subprocesses can have to the file-mapping object 
    /// if the security attributes of the file-mapping object granted the subprocesses access.
    /// This parameter must be compatible with the protection flags that are specified by the flProtect parameter 
    /// of CreateFileMapping and other file-mapping functions.
    /// </summary>
    [FlagsAttribute]
    public enum MapAccess : int
    {
        /// <summary>
        /// A copy-on-write view of the file is mapped.
        /// </summary>
        Copy = 0x00000001,
        /// <summary>
        /// A read/write view of the file is mapped. The mapping must have been created with read
        /// and write protection.
        /// </summary>
        Write = 0x00000002,
        /// <summary>
        /// A read-only view of the file is mapped. The file must be opened with read access.
        /// </summary>
        Read = 0x00000004,
        /// <summary>
        /// A view of the file is mapped with all access rights.
        /// </summary>
        All = 0x000F001F,
        /// <summary>
        /// An executable view of the file is mapped.
        /// The file must be opened with read access and execute access by using the CreateFile function.
        /// </summary>
        Execute = 0x00000020,
    }
    /// <summary>
    /// Values match the Win32 page protection constants passed as flProtect. Only one base
    /// protection applies at a time. Guard, NoCache and WriteCombine are modifiers that are
    /// combined with one of them.
    /// </summary>
    [FlagsAttribute]
    public enum Protection : uint
    {
        NoAccess = 0x01,
        ReadOnly = 0x02,
        ReadWrite = 0x04,
        WriteCopy = 0x08,
        Execute = 0x10,
        ExecuteRead = 0x20,
        ExecuteReadWrite = 0x40,
        ExecuteWriteCopy = 0x80,
        Guard = 0x100,
        NoCache = 0x200,
        WriteCombine = 0x400
    }

    /// <summary>
    /// Operators for comparing or combining values. none is zero, so it is the default for an unset
    /// field of this type.
    /// </summary>
    internal enum Op
    {
        none,
        lt,     // <
        gt,     // >
        eq,     // ==
        ne,     // !=
        and,
        or,
        not
    };
    /// <summary>
    /// Outcome of a three-way comparison, given as lt, eq or gt.
    /// </summary>
    internal enum Result
    {
        xx,
        lt,
        eq,
        gt
    };
}
