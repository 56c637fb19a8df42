/*
 * Declares the COM interop surface of a server library: a session that connects and carries login
 * settings, tables opened through that session to fetch, insert, change and delete rows, and the
 * filters, field structures, row sets, rows, messages and transactions they exchange. Each
 * I-prefixed interface is dual, and every member carries a DispId that must match the server's
 * type library for late-bound calls. The plain-named interfaces that carry a CoClass attribute let
 * C# write new Table() and similar, which creates the matching Class type and returns it as that
 * interface. Session events reach .NET through _ISrvrSessionEvents_EventProvider. It looks up the
 * session's connection point on the first subscription and advises one sink helper per handler. It
 * releases the point again when the last handler is removed or the provider is disposed, and its
 * add and remove methods run one at a time under a lock on the provider.
 */
using Microsoft.Win32;
using PelnoLin;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.Versioning;
using System.Threading;

#pragma warning disable 1591

namespace PelnoLin
{
    /// <summary>
    /// Has no CoClass attribute, so new DataRow() does not compile; row objects arrive from COM
    /// calls such as IDataRowSet.GetRow.
    /// </summary>
    [Guid("5C4B2F1E-6D2A-4F7B-9B8E-3A1C0D9E7F21")]
    [ComImport]
    public interface DataRow : IDataRow
    {
    }

    /// <summary>
    /// Shares IDataRowSet's GUID and names DataRowSetClass as its CoClass, so new DataRowSet()
    /// creates a DataRowSetClass and hands it back typed as this interface.
    /// </summary>
    [Guid("28A6B3D1-E795-4E0E-A1A5-D28217E510C1")]
    [CoClass(typeof(DataRowSetClass))]
    [ComImport]
    public interface DataRowSet : IDataRowSet
    {
    }

    /// <summary>
    /// The creatable object behind DataRowSet; every member is extern and the runtime forwards each
    /// call to the COM object, while ClassInterfaceType.None means no extra class interface is
    /// generated for it.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("919CE250-70B0-40E4-8D5D-E0E5D253FE7F")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class DataRowSetClass : IDataRowSet, DataRowSet
    {
        /// <summary>
        /// Carries the same DispId 1 as IDataRowSet.Count; each extern member in a Class type
        /// repeats its interface counterpart's DispId so both views reach the same server member.
        /// </summary>
        [DispId(1)]
        public virtual extern int Count { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        /// <summary>
        /// The row comes back marshaled as an IDispatch inside a plain object, which the caller
        /// converts to the row interface it needs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(2)]
        public virtual extern object GetRow([In] int Index);
    }

    /// <summary>
    /// Comparison operators passed to IFilter.Add and ITable.AddUpdateFilter; the values are
    /// implicit, so only their numeric value crosses the COM boundary.
    /// </summary>
    [Guid("1D4D46FD-0278-4802-B693-E2DDBDADDEC3")]
    public enum ECondition
    {
        /// <summary>
        /// Value 0; each following member is one higher, ending with conGreaterOrEqual at 5, so
        /// inserting or reordering members would shift every value the server receives.
        /// </summary>
        conEqual,
        conNotEqual,
        conLess,
        conLessOrEqual,
        conGreater,
        conGreaterOrEqual
    }

    /// <summary>
    /// Operation argument of ITable.AddUpdateFilter; logAnd is 0 and logOr is 1.
    /// </summary>
    [Guid("D45B3F14-F666-4C24-A319-0F7B1D5F349D")]
    public enum ELogicalOperation
    {
        logAnd,
        logOr
    }

    /// <summary>
    /// Argument of ITable.SetOnlineUpdates; subEnabled is 0 and subDisabled is 1, so a
    /// default-initialized value of this enum is subEnabled.
    /// </summary>
    [Guid("D91AB87E-9773-4218-A54D-8E65F2DED82E")]
    public enum ESubscribtion
    {
        subEnabled,
        subDisabled
    }

    /// <summary>
    /// Passed to ITable.Open and ITransaction.Open; tabAdrr is 0 and tabNoneAddr is 1.
    /// </summary>
    [Guid("B32A45B2-386D-4792-86FB-8EEBD886DB0C")]
    public enum ETableType
    {
        tabAdrr,
        tabNoneAddr
    }

    /// <summary>
    /// Shares IFilter's GUID; new Filter() creates a FilterClass and returns it typed as this
    /// interface.
    /// </summary>
    [Guid("E57A25C6-9F96-45AB-8638-47DDC7BB5C35")]
    [CoClass(typeof(FilterClass))]
    [ComImport]
    public interface Filter : IFilter
    {
    }

    /// <summary>
    /// The creatable object behind Filter, forwarding each extern member to the COM object under
    /// the same DispIds as IFilter.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("626D757F-009E-483B-AFDF-28D6793DB03E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class FilterClass : IFilter, Filter
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Clear();
        /// <summary>
        /// Both the field and the value are by-ref VARIANTs, so a caller needs local object
        /// variables, e.g. object f = 2; object v = 10; filter.Add(ref f, ECondition.conGreater,
        /// ref v) sends field 2, operator 4 and value 10.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Add([MarshalAs(UnmanagedType.Struct), In] ref object pIndexVar, [In] ECondition Condition, [MarshalAs(UnmanagedType.Struct), In] ref object pVal);
        /// <summary>
        /// Both getter and setter marshal the value as an IDispatch pointer, so whatever is
        /// assigned must be reachable through IDispatch.
        /// </summary>
        [DispId(3)]
        public virtual extern object Structure { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
    }

    /// <summary>
    /// Item is the default member, so a caller reads and writes a field by its name or by its
    /// index in the table's structure.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("6E0F5A3B-2C8D-4B1A-8F7E-1D2C3B4A5968")]
    [ComImport]
    public interface IDataRow
    {
        /// <summary>
        /// Index and value each travel as a VARIANT, so an int index arrives as VT_I4 and a string
        /// index as VT_BSTR, and the getter's result takes whatever .NET type matches the VARIANT
        /// the server returns.
        /// </summary>
        [DispId(0)]
        object this[[In, MarshalAs(UnmanagedType.Struct)] object Index] { [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Struct)] get; [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.Struct)] set; }
    }

    /// <summary>
    /// FDual lets callers bind either through the vtable or through IDispatch and the DispIds, and
    /// FNonExtensible means the object adds no members at run time; vtable slots follow declaration
    /// order, so members here must not be reordered.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("28A6B3D1-E795-4E0E-A1A5-D28217E510C1")]
    [ComImport]
    public interface IDataRowSet
    {
        /// <summary>
        /// A read-only property, unlike IMessage.Count, which is declared as a method.
        /// </summary>
        [DispId(1)]
        int Count { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        /// <summary>
        /// Takes an int Index and returns the row as an IDispatch; the same signature appears on
        /// DataRowSetClass.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(2)]
        object GetRow([In] int Index);
    }

    /// <summary>
    /// FilterClass and Filter depend on this interface's member order and DispIds 1 to 3.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("E57A25C6-9F96-45AB-8638-47DDC7BB5C35")]
    [ComImport]
    public interface IFilter
    {
        /// <summary>
        /// Takes no arguments; failure HRESULTs from this and the other members surface as .NET
        /// exceptions because none of these declarations use PreserveSig.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Clear();
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Add([MarshalAs(UnmanagedType.Struct), In] ref object pIndexVar, [In] ECondition Condition, [MarshalAs(UnmanagedType.Struct), In] ref object pVal);
        /// <summary>
        /// Read-write here, whereas ITable.Structure is read-only.
        /// </summary>
        [DispId(3)]
        object Structure { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
    }

    /// <summary>
    /// Count is a method with DispId 1 rather than a property, so C# calls it as msg.Count().
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("932B092F-4182-40EA-B2C8-314032B8B2A1")]
    [ComImport]
    public interface IMessage
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Count();
        /// <summary>
        /// Returns a VARIANT, so the .NET type of each result depends on the server, e.g. an int
        /// for VT_I4 or a string for VT_BSTR.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object Value([In] int Index);
        /// <summary>
        /// Takes the same kind of int Index as Value and returns an int for that position.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int Separator([In] int Index);
        /// <summary>
        /// No arguments and an int result, DispId 4.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(4)]
        int Command();
    }

    /// <summary>
    /// Session settings are read-write BSTR and int properties; Connect, Disconnect, CryptoStart
    /// and CryptoStop are the only methods.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("5194DAD8-D42B-49E6-9065-E576C66E34E2")]
    [ComImport]
    public interface ISrvrSession
    {
        /// <summary>
        /// Marshaled as a BSTR both ways; a null string marshals as a null BSTR.
        /// </summary>
        [DispId(1)]
        string ServerAddress { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// A plain 32-bit int, so it needs no marshaling attribute.
        /// </summary>
        [DispId(2)]
        int ServerPort { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(3)]
        string UserName { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(4)]
        string Password { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// Connect and Disconnect take no arguments and return nothing, so a failure can only show
        /// up as an exception from the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(5)]
        void Connect();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(6)]
        void Disconnect();
        [DispId(7)]
        string CatalogName { [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// Four BSTR arguments in this fixed order; as all are strings, swapping two still compiles
        /// but sends each value in the wrong position.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void CryptoStart([MarshalAs(UnmanagedType.BStr), In] string FileName, [MarshalAs(UnmanagedType.BStr), In] string BaseName, [In, MarshalAs(UnmanagedType.BStr)] string NodeName, [MarshalAs(UnmanagedType.BStr), In] string RemoteName);
        /// <summary>
        /// No arguments, DispId 9, paired by name with CryptoStart.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(9)]
        void CryptoStop();
        /// <summary>
        /// Completes DispIds 1 to 10 on this interface without gaps.
        /// </summary>
        [DispId(10)]
        string JournalName { [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
    }

    /// <summary>
    /// Message is the server's Message object that the status refers to, passed as an IDispatch.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("3F8A1B2C-7D4E-4A5F-B6C7-D8E9F0A1B2C3")]
    [ComImport]
    public interface IStatusMessage
    {
        /// <summary>
        /// Code, Class, Description and Message are all read-only, with DispIds 1 to 4, so a status
        /// object is only read by .NET code.
        /// </summary>
        [DispId(1)]
        int Code { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [DispId(2)]
        int Class { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [DispId(3)]
        string Description { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(4)]
        object Message { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
    }

    /// <summary>
    /// Describes fields by position: each method takes an int and returns one attribute of that
    /// field.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("2672FE7C-E1E2-432B-A0C3-9EDCA53DFC29")]
    [ComImport]
    public interface IStructure
    {
        /// <summary>
        /// Starts at DispId 2, because DispId 1 is Count, which only IStructure2 declares.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(2)]
        string FieldName([In] int Index);
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FieldAcronym([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FieldDispName([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(5)]
        int FieldType([In] int Index);
        /// <summary>
        /// The parameter is named i here and in IStructure2, unlike the Index of the other methods.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int FieldNum([In] int i);
    }

    /// <summary>
    /// Repeats every IStructure member with the same DispId because a ComImport interface does not
    /// bring its base's methods into its own vtable; removing the repeats would shift the slots
    /// .NET calls through.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("1361B71C-8791-4C97-A528-77A09DC89959")]
    [ComImport]
    public interface IStructure2 : IStructure
    {
        /// <summary>
        /// Declared first, so in this interface's vtable Count precedes FieldName.
        /// </summary>
        [DispId(1)]
        int Count { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(2)]
        string FieldName([In] int Index);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        string FieldAcronym([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(4)]
        string FieldDispName([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(5)]
        int FieldType([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(6)]
        int FieldNum([In] int i);
        /// <summary>
        /// FieldVisible, FieldLinked and FieldCalculate return int rather than bool, so callers
        /// compare the result against a number.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int FieldVisible([In] int Index);
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int FieldLinked([In] int Index);
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int FieldCalculate([In] int Index);
    }

    /// <summary>
    /// Table operations: opening through a session, fetching rows, editing them, and managing
    /// online updates, retrieved fields and update filters.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("817A4470-30C6-40B2-8B1E-0C6C0E31FB55")]
    [ComImport]
    public interface ITable
    {
        /// <summary>
        /// [Optional] lets C# callers omit Filter; the runtime then passes Type.Missing, which COM
        /// receives as a missing VARIANT parameter.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int GetData([In, MarshalAs(UnmanagedType.Struct), Optional] object Filter);
        /// <summary>
        /// Read-only and returned as an IDispatch, the same marshaling as IFilter.Structure's
        /// getter.
        /// </summary>
        [DispId(2)]
        object Structure { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Takes the session as an IDispatch, so a SrvrSession instance is passed as is; the name
        /// is a BSTR and Type sends 0 for tabAdrr or 1 for tabNoneAddr.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Open([In, MarshalAs(UnmanagedType.IDispatch)] object SrvrSession, [In, MarshalAs(UnmanagedType.BStr)] string Name, [In] ETableType Type);
        /// <summary>
        /// Same optional Filter parameter and int result as GetData, under DispId 5.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int GetSlice([In, MarshalAs(UnmanagedType.Struct), Optional] object Filter);
        /// <summary>
        /// Sends 0 for subEnabled or 1 for subDisabled.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void SetOnlineUpdates([In] ESubscribtion Val);
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Clear();
        /// <summary>
        /// Insert and Modify take a whole row as an IDispatch, while Delete takes only an int
        /// Recid.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Insert([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(10)]
        void Modify([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow);
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Delete([In] int Recid);
        /// <summary>
        /// Each call passes one field as a by-ref VARIANT; ClearRetrieveFields takes no arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(12)]
        void RetrieveField([MarshalAs(UnmanagedType.Struct), In] ref object Field);
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ClearRetrieveFields();
        /// <summary>
        /// Takes a parent id and a logical operation on top of the field, condition and value that
        /// IFilter.Add takes, e.g. object f = 3; object v = 100; table.AddUpdateFilter(0,
        /// ELogicalOperation.logAnd, ref f, ECondition.conLess, ref v) sends operation 0 and
        /// condition 2.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int AddUpdateFilter([In] int ParentId, [In] ELogicalOperation Operation, [MarshalAs(UnmanagedType.Struct), In] ref object Field, [In] ECondition Condition, [MarshalAs(UnmanagedType.Struct), In] ref object Value);
        /// <summary>
        /// Takes an int FilterId, the same type AddUpdateFilter returns.
        /// </summary>
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void DeleteUpdateFilter([In] int FilterId);
        /// <summary>
        /// Passes one field as a by-ref VARIANT; ClearRetrieveUpdateFields is its no-argument
        /// counterpart.
        /// </summary>
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void RetrieveUpdateField([In, MarshalAs(UnmanagedType.Struct)] ref object pIndexVar);
        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ClearRetrieveUpdateFields();
    }

    /// <summary>
    /// Opened like ITable, with a session, a name and an ETableType, and Execute sends a row object
    /// as an IDispatch.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("BC7CC7EC-D9D1-4271-8B31-F99BE3C5A9F0")]
    [ComImport]
    public interface ITransaction
    {
        /// <summary>
        /// Declaration order sets the vtable slot, so Execute must stay before Open here even
        /// though its DispId is lower.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(2)]
        void Execute([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow);
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Open([MarshalAs(UnmanagedType.IDispatch), In] object SrvrSession, [MarshalAs(UnmanagedType.BStr), In] string Name, [In] ETableType Type);
    }

    /// <summary>
    /// Shares IMessage's GUID; new Message() creates a MessageClass.
    /// </summary>
    [Guid("932B092F-4182-40EA-B2C8-314032B8B2A1")]
    [CoClass(typeof(MessageClass))]
    [ComImport]
    public interface Message : IMessage
    {
    }

    /// <summary>
    /// The creatable object behind Message; it adds nothing beyond IMessage's four members.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("B01E956E-EC4D-470A-B717-B1FE6F892921")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class MessageClass : IMessage, Message
    {
        /// <summary>
        /// Each extern member repeats IMessage's DispId so the class and interface agree.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int Count();
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object Value([In] int Index);
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int Separator([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(4)]
        public virtual extern int Command();
    }

    /// <summary>
    /// Also inherits _ISrvrSessionEvents_Event, so OnLogin, OnConnectionLost, OnMessage and
    /// OnStatusMessage can be subscribed with += on a value typed as SrvrSession.
    /// </summary>
    [Guid("5194DAD8-D42B-49E6-9065-E576C66E34E2")]
    [CoClass(typeof(SrvrSessionClass))]
    [ComImport]
    public interface SrvrSession : ISrvrSession, _ISrvrSessionEvents_Event
    {
    }

    /// <summary>
    /// ComSourceInterfaces names the outgoing event interface _ISrvrSessionEvents; the string is a
    /// null-separated list that ends with a double null.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("PelnoLin._ISrvrSessionEvents\0\0")]
    [Guid("727BB9ED-54D2-40A7-A6B1-A94ED206FC41")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class SrvrSessionClass : ISrvrSession, SrvrSession, _ISrvrSessionEvents_Event
    {
        /// <summary>
        /// Each property here repeats the DispId and BSTR marshaling of ISrvrSession for both its
        /// getter and setter.
        /// </summary>
        [DispId(1)]
        public virtual extern string ServerAddress { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(2)]
        public virtual extern int ServerPort { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(3)]
        public virtual extern string UserName { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(4)]
        public virtual extern string Password { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Connect();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(6)]
        public virtual extern void Disconnect();
        [DispId(7)]
        public virtual extern string CatalogName { [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// Same argument order and BSTR marshaling as ISrvrSession.CryptoStart.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CryptoStart([MarshalAs(UnmanagedType.BStr), In] string FileName, [In, MarshalAs(UnmanagedType.BStr)] string BaseName, [MarshalAs(UnmanagedType.BStr), In] string NodeName, [MarshalAs(UnmanagedType.BStr), In] string RemoteName);
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CryptoStop();
        [DispId(10)]
        public virtual extern string JournalName { [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// The four events are extern; += and -= go through _ISrvrSessionEvents_Event, whose add
        /// and remove methods match those of _ISrvrSessionEvents_EventProvider below.
        /// </summary>
        public virtual extern event _ISrvrSessionEvents_OnLoginEventHandler OnLogin;
        public virtual extern event _ISrvrSessionEvents_OnConnectionLostEventHandler OnConnectionLost;
        public virtual extern event _ISrvrSessionEvents_OnMessageEventHandler OnMessage;
        public virtual extern event _ISrvrSessionEvents_OnStatusMessageEventHandler OnStatusMessage;
    }

    /// <summary>
    /// No CoClass attribute, so it cannot be created with new.
    /// </summary>
    [Guid("4A7C9E1D-3B5F-4D8A-9C2E-6F1B3D5A7C9E")]
    [ComImport]
    public interface StatusMessage : IStatusMessage
    {
    }

    /// <summary>
    /// Extends IStructure2 with StructureClass as its CoClass, so a value typed Structure offers
    /// Count and the three extra field queries.
    /// </summary>
    [Guid("1361B71C-8791-4C97-A528-77A09DC89959")]
    [CoClass(typeof(StructureClass))]
    [ComImport]
    public interface Structure : IStructure2
    {
    }

    /// <summary>
    /// Combines ITable with _ITableEvents_Event, so new Table() creates a TableClass whose events
    /// can be subscribed through this interface.
    /// </summary>
    [Guid("817A4470-30C6-40B2-8B1E-0C6C0E31FB55")]
    [CoClass(typeof(TableClass))]
    [ComImport]
    public interface Table : ITable, _ITableEvents_Event
    {
    }

    /// <summary>
    /// Combines ITransaction with _ITransactionEvents_Event in the same way Table does for tables.
    /// </summary>
    [Guid("BC7CC7EC-D9D1-4271-8B31-F99BE3C5A9F0")]
    [CoClass(typeof(TransactionClass))]
    [ComImport]
    public interface Transaction : ITransaction, _ITransactionEvents_Event
    {
    }

    /// <summary>
    /// Bridges the session's COM connection point to .NET event handlers. Each subscribed handler
    /// is wrapped in a sink helper that stays advised until the same handler is removed or the
    /// provider is disposed.
    /// </summary>
    internal sealed partial class _ISrvrSessionEvents_EventProvider : _ISrvrSessionEvents_Event, IDisposable
    {
        /// <summary>
        /// The session's COM object, cast in the constructor and kept so Init can look the
        /// connection point up again after the last handler is removed.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// One _ISrvrSessionEvents_SinkHelper per subscribed handler, in subscription order; Init
        /// and the release paths set it together with m_ConnectionPoint, so the two are null
        /// together.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null before the first subscription and again after the last removal; the add methods
        /// take null as the signal to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Called under the provider's lock from each add method when no connection point is held;
        /// it also starts a fresh, empty helper list.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            // Built from raw bytes; the value must equal the IID of the session's event interface,
            // or the lookup below fails.
            Guid eventsGuid = new Guid(new byte[] { 162, 31, 206, 148, 241, 195, 212, 65, 164, 31, 65, 117, 57, 169, 84, 153 });
            // FindConnectionPoint throws if the container has no such point, leaving
            // m_ConnectionPoint null so the next add tries again.
            m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each call creates its own sink helper and Advise cookie, so adding the same handler
        /// twice gives two advised helpers.
        /// </summary>
        public void add_OnLogin(_ISrvrSessionEvents_OnLoginEventHandler h)
        {
            // Locks on the provider itself, so add and remove calls for all four events run one at
            // a time.
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ISrvrSessionEvents_SinkHelper sinkHelper = new _ISrvrSessionEvents_SinkHelper();
                // Advise writes the cookie straight into the helper's field, and Unadvise needs
                // that cookie later; if Advise throws, the helper never reaches the list.
                m_ConnectionPoint.Advise(sinkHelper, out sinkHelper.m_dwCookie);
                sinkHelper.m_OnLoginDelegate = h;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                // Runs even when Init or Advise throws, so a failed subscription does not leave
                // the lock held.
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper whose OnLogin delegate equals h; a handler never added, or one
        /// added for another event, matches nothing and the call does nothing.
        /// </summary>
        public void remove_OnLogin(_ISrvrSessionEvents_OnLoginEventHandler h)
        {
            Monitor.Enter(this);
            try
            {
                // Null when no handler is subscribed, so removing at that point does nothing.
                if (m_aEventSinkHelpers != null)
                {
                    // count is read before RemoveAt, so count == 1 below means the list just
                    // became empty; e.g. with helpers for OnLogin and OnMessage, removing the
                    // OnLogin one sees count 2 and keeps the point, and removing the OnMessage one
                    // next sees count 1 and releases it.
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _ISrvrSessionEvents_SinkHelper sinkHelper = (_ISrvrSessionEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Helpers made for other events have a null OnLogin delegate and are
                        // skipped; delegate Equals compares target and method, so a new delegate
                        // for the same method and object also matches.
                        if (sinkHelper.m_OnLoginDelegate != null && sinkHelper.m_OnLoginDelegate.Equals(h))
                        {
                            // Index i stays valid for this removal because the loop breaks right
                            // after it.
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                // Drops the wrapper's reference to the point; with
                                // m_ConnectionPoint null, the next add calls Init and looks it up
                                // again.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Only one helper is removed per call, so a handler added twice needs
                            // two removes.
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_OnLogin, storing the handler in the helper's OnConnectionLost slot;
        /// all four events share one connection point and one helper list.
        /// </summary>
        public void add_OnConnectionLost(_ISrvrSessionEvents_OnConnectionLostEventHandler h)
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ISrvrSessionEvents_SinkHelper sinkHelper = new _ISrvrSessionEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out sinkHelper.m_dwCookie);
                sinkHelper.m_OnConnectionLostDelegate = h;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Mirror of remove_OnLogin that matches on the OnConnectionLost delegate; the count == 1
        /// release counts helpers of all four events.
        /// </summary>
        public void remove_OnConnectionLost(_ISrvrSessionEvents_OnConnectionLostEventHandler h)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _ISrvrSessionEvents_SinkHelper sinkHelper = (_ISrvrSessionEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_OnConnectionLostDelegate != null && sinkHelper.m_OnConnectionLostDelegate.Equals(h))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same pattern for OnMessage; each helper gets only the slot of the event it was created
        /// for.
        /// </summary>
        public void add_OnMessage(_ISrvrSessionEvents_OnMessageEventHandler h)
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ISrvrSessionEvents_SinkHelper sinkHelper = new _ISrvrSessionEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out sinkHelper.m_dwCookie);
                sinkHelper.m_OnMessageDelegate = h;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches only helpers whose OnMessage delegate is set, then unadvises and releases
        /// exactly as the other remove methods do.
        /// </summary>
        public void remove_OnMessage(_ISrvrSessionEvents_OnMessageEventHandler h)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _ISrvrSessionEvents_SinkHelper sinkHelper = (_ISrvrSessionEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_OnMessageDelegate != null && sinkHelper.m_OnMessageDelegate.Equals(h))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same pattern for OnStatusMessage, advising a new helper even when other events already
        /// have helpers on the same point.
        /// </summary>
        public void add_OnStatusMessage(_ISrvrSessionEvents_OnStatusMessageEventHandler h)
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ISrvrSessionEvents_SinkHelper sinkHelper = new _ISrvrSessionEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out sinkHelper.m_dwCookie);
                sinkHelper.m_OnStatusMessageDelegate = h;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Last of the four remove methods; whichever event's handler is removed last releases the
        /// shared connection point.
        /// </summary>
        public void remove_OnStatusMessage(_ISrvrSessionEvents_OnStatusMessageEventHandler h)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _ISrvrSessionEvents_SinkHelper sinkHelper = (_ISrvrSessionEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_OnStatusMessageDelegate != null && sinkHelper.m_OnStatusMessageDelegate.Equals(h))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The cast throws InvalidCastException if the object does not implement
        /// IConnectionPointContainer, while the connection point is only looked up later, in Init.
        /// </summary>
        public _ISrvrSessionEvents_EventProvider(object connectionPointContainer)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)connectionPointContainer;
        }

        /// <summary>
        /// Unadvises every helper still in the list and releases the connection point. Dispose runs
        /// it too; a failing COM call is ignored, as the provider is going away.
        /// </summary>
        ~_ISrvrSessionEvents_EventProvider()
        {
            try
            {
                // When no handler is subscribed the list is null too, so nothing is touched.
                if (m_ConnectionPoint != null)
                {
                    // Unadvises each remaining helper by its cookie, whatever event it serves.
                    for (int i = 0; i < m_aEventSinkHelpers.Count; i++)
                    {
                        m_ConnectionPoint.Unadvise(((_ISrvrSessionEvents_SinkHelper)m_aEventSinkHelpers[i]).m_dwCookie);
                    }
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Invoking Object.Finalize through reflection dispatches to this class's finalizer, so the
        /// same cleanup runs at once.
        /// </summary>
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            // Keeps the garbage collector from running the finalizer a second time after Dispose
            // has already run it.
            GC.SuppressFinalize(this);
        }
    }
}
