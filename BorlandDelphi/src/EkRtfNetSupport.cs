/*
 * Defines exception types for runtime and RTF errors, a file-backed text device factory, and
 * several plain data records. Each exception, the factory and each struct has a static constructor
 * that first forces the class constructor of a unit type, either Borland.Delphi.Units.System or
 * EkRtfCons.Units.EkRtfCons, so that unit-level state is ready before any of these types is used.
 * Each exception and the factory also carries a nested metaclass. The metaclass's static
 * constructor stores one shared instance in a public static field, then runs the outer type's
 * static constructor, and its CreateInstance overloads map one-to-one onto the outer type's
 * constructors. The factory's Open and Close change a Text record's Mode and attach or detach a
 * StreamReader or StreamWriter on its Filename.
 */
namespace Borland.Delphi
{
    using System;

    /// <summary>
    /// Derives from ERuntimeError, so any handler that catches ERuntimeError also catches it; its
    /// metaclass sets FClassParent from RuntimeErrorMetaclass.jt in the same way.
    /// </summary>
    [Borland.Delphi.TUnitName("Borland.Delphi.System")]
    public class EEndOfFile : ERuntimeError
    {
        /// <summary>
        /// RunClassConstructor runs the System unit's class constructor at most once, so repeated
        /// calls from every type in this namespace cost nothing after the first.
        /// </summary>
        static EEndOfFile()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Borland.Delphi.Units.System).TypeHandle);
        }

        /// <summary>
        /// The three constructors only forward to ERuntimeError and add no state; the parameterless
        /// one leaves the message to the base default.
        /// </summary>
        public EEndOfFile()
        {
        }

        public EEndOfFile(string message) :
            base(message)
        {
        }

        public EEndOfFile(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        /// <summary>
        /// Hidden from COM and marked non-CLS-compliant; instances are meant to be built through
        /// CreateInstance on the shared EndOfFileInstance rather than with new at each call site.
        /// </summary>
        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class EndOfFileMetaclass : ERuntimeError.RuntimeErrorMetaclass
        {
            /// <summary>
            /// Because the metaclass has an explicit static constructor, any read of this field
            /// first runs that constructor, so outside code does not observe it as null.
            /// </summary>
            public static EEndOfFile.EndOfFileMetaclass EndOfFileInstance;

            public EndOfFileMetaclass()
            {
                // FInstanceTypeHandle records which .NET type this metaclass builds, and
                // FClassParent links it to the ERuntimeError metaclass chain.
                this.FInstanceTypeHandle = typeof(EEndOfFile).TypeHandle;
                this.FClassParent = ERuntimeError.RuntimeErrorMetaclass.jt;
            }

            static EndOfFileMetaclass()
            {
                // The shared instance is stored before EEndOfFile's static constructor runs, so
                // anything in that constructor chain that reads EndOfFileInstance already finds it
                // set.
                EEndOfFile.EndOfFileMetaclass.EndOfFileInstance = new EEndOfFile.EndOfFileMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EEndOfFile).TypeHandle);
            }

            /// <summary>
            /// Returns object, so callers must cast to EEndOfFile or a base type; the overloads
            /// match the three constructors above.
            /// </summary>
            public virtual object CreateInstance()
            {
                return new EEndOfFile();
            }

            public virtual object CreateInstance(string message)
            {
                return new EEndOfFile(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EEndOfFile(message, innerException);
            }
        }
    }

    /// <summary>
    /// Same shape as EEndOfFile: an ERuntimeError subclass whose only extra behavior is forcing the
    /// System unit's class constructor.
    /// </summary>
    [Borland.Delphi.TUnitName("Borland.Delphi.System")]
    public class EDiskFull : ERuntimeError
    {
        static EDiskFull()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Borland.Delphi.Units.System).TypeHandle);
        }

        public EDiskFull()
        {
        }

        public EDiskFull(string message) :
            base(message)
        {
        }

        public EDiskFull(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        /// <summary>
        /// The shared metaclass object for EDiskFull, stored in DiskFullInstance by the static
        /// constructor below.
        /// </summary>
        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class DiskFullMetaclass : ERuntimeError.RuntimeErrorMetaclass
        {
            public static EDiskFull.DiskFullMetaclass DiskFullInstance;

            public DiskFullMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EDiskFull).TypeHandle;
                this.FClassParent = ERuntimeError.RuntimeErrorMetaclass.jt;
            }

            static DiskFullMetaclass()
            {
                // The instance is assigned before EDiskFull's own static constructor is forced,
                // which keeps the same ordering as the other metaclasses in this namespace.
                EDiskFull.DiskFullMetaclass.DiskFullInstance = new EDiskFull.DiskFullMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EDiskFull).TypeHandle);
            }

            /// <summary>
            /// Each overload builds a new EDiskFull and returns it as object; the caller owns the
            /// result and throws or discards it.
            /// </summary>
            public virtual object CreateInstance()
            {
                return new EDiskFull();
            }

            public virtual object CreateInstance(string message)
            {
                return new EDiskFull(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EDiskFull(message, innerException);
            }
        }
    }

    /// <summary>
    /// Another ERuntimeError subclass with the same constructor set and metaclass pattern as
    /// EEndOfFile and EDiskFull.
    /// </summary>
    [Borland.Delphi.TUnitName("Borland.Delphi.System")]
    public class EInvalidInput : ERuntimeError
    {
        static EInvalidInput()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Borland.Delphi.Units.System).TypeHandle);
        }

        public EInvalidInput()
        {
        }

        public EInvalidInput(string message) :
            base(message)
        {
        }

        public EInvalidInput(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class InvalidInputMetaclass : ERuntimeError.RuntimeErrorMetaclass
        {
            public static EInvalidInput.InvalidInputMetaclass InvalidInputInstance;

            public InvalidInputMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EInvalidInput).TypeHandle;
                this.FClassParent = ERuntimeError.RuntimeErrorMetaclass.jt;
            }

            /// <summary>
            /// Sets InvalidInputInstance first, then runs EInvalidInput's static constructor, which
            /// in turn forces the System unit.
            /// </summary>
            static InvalidInputMetaclass()
            {
                EInvalidInput.InvalidInputMetaclass.InvalidInputInstance = new EInvalidInput.InvalidInputMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EInvalidInput).TypeHandle);
            }

            public virtual object CreateInstance()
            {
                return new EInvalidInput();
            }

            public virtual object CreateInstance(string message)
            {
                return new EInvalidInput(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EInvalidInput(message, innerException);
            }
        }
    }

    /// <summary>
    /// Derives from System.Exception directly rather than ERuntimeError, so handlers that catch
    /// ERuntimeError do not catch it.
    /// </summary>
    [Borland.Delphi.TUnitName("Borland.Delphi.System")]
    public class EClassDelegatorError : System.Exception
    {
        static EClassDelegatorError()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Borland.Delphi.Units.System).TypeHandle);
        }

        public EClassDelegatorError()
        {
        }

        public EClassDelegatorError(string message) :
            base(message)
        {
        }

        public EClassDelegatorError(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        /// <summary>
        /// Derives from DelphiClass rather than RuntimeErrorMetaclass, and its constructor sets
        /// only FInstanceTypeHandle and leaves FClassParent at whatever DelphiClass provides.
        /// </summary>
        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class ClassDelegatorErrorMetaclass : Borland.Delphi.DelphiClass
        {
            public static EClassDelegatorError.ClassDelegatorErrorMetaclass ClassDelegatorErrorInstance;

            public ClassDelegatorErrorMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EClassDelegatorError).TypeHandle;
            }

            static ClassDelegatorErrorMetaclass()
            {
                EClassDelegatorError.ClassDelegatorErrorMetaclass.ClassDelegatorErrorInstance = new EClassDelegatorError.ClassDelegatorErrorMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EClassDelegatorError).TypeHandle);
            }

            public virtual object CreateInstance()
            {
                return new EClassDelegatorError();
            }

            public virtual object CreateInstance(string message)
            {
                return new EClassDelegatorError(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EClassDelegatorError(message, innerException);
            }
        }
    }

    /// <summary>
    /// Implements ITextDeviceFactory with no fields of its own: all state lives on the Text record
    /// passed to Open and Close, so one factory instance can serve many Text records.
    /// </summary>
    internal class FileTextDeviceFactory : Borland.Delphi.ITextDeviceFactory
    {
        /// <summary>
        /// Returns 0 on every path through this body; failures from the stream constructors, such
        /// as a missing file or denied access, surface as exceptions rather than as a nonzero
        /// result.
        /// </summary>
        public int Open(Borland.Delphi.Text t, ushort Mode)
        {
            System.Int32 result;
            result = 0;
            // Open acts only when t.Mode already holds 55217, 55218 or 55219; any other current
            // value, including the 55216 that Close stores, leaves t and its streams untouched.
            if (t.Mode == 55217 || t.Mode == 55218 || t.Mode == 55219)
            {
                // The exact value 55217 opens a reader, and the writer reference is cleared so
                // only one direction is attached at a time.
                if (Mode == 55217)
                {
                    // The third argument enables byte-order-mark detection, so a UTF-8 or UTF-16
                    // BOM in the file overrides AnsiEncoding, which applies only when no BOM is
                    // present.
                    t.Reader = new System.IO.StreamReader(t.Filename, Borland.Delphi.Units.System.AnsiEncoding, true);
                    t.Writer = null;
                }
                else
                {
                    // This is a bit test, not an equality test: 55218 & 55218 = 55218 passes, and
                    // 55219 is 55218 with the low bit added, so 55219 & 55218 = 55218 also passes;
                    // any other requested Mode that contains every bit of 55218 would open a
                    // writer too.
                    if ((Mode & 55218) == 55218)
                    {
                        // The append flag is true only for 55219, so 55219 adds to an existing
                        // file while 55218 truncates it; this constructor uses StreamWriter's
                        // default UTF-8 encoding, not AnsiEncoding.
                        t.Writer = new System.IO.StreamWriter(t.Filename, Mode == 55219);
                        t.Reader = null;
                    }
                }
                // result is never changed after being set to 0, so this branch is always taken.
                // The requested Mode is stored even when neither branch opened a stream. If a
                // constructor above throws, control never reaches this line and t.Mode keeps its
                // old value.
                if (result == 0)
                {
                    t.Mode = Mode;
                }
            }
            return result;
        }

        /// <summary>
        /// Can be called on a Text with no streams attached, because each close is guarded by a
        /// null check; afterwards Reader and Writer are both null and Mode is 55216, whatever the
        /// starting state.
        /// </summary>
        public int Close(Borland.Delphi.Text t)
        {
            // The casts require Reader to be a StreamReader and Writer to be a StreamWriter; any
            // other reader or writer type attached to t makes this throw InvalidCastException
            // before the fields are reset.
            if (t.Reader != null)
            {
                ((System.IO.StreamReader)t.Reader).BaseStream.Close();
            }
            if (t.Writer != null)
            {
                ((System.IO.StreamWriter)t.Writer).BaseStream.Close();
            }
            // The references are cleared only after both streams are closed, so a later Close sees
            // nulls and skips the stream calls.
            t.Reader = null;
            t.Writer = null;
            t.Mode = 55216;
            return 0;
        }

        /// <summary>
        /// Free and the members that follow give this plain .NET class the TObject-style surface;
        /// each one forwards to TObjectHelper with this or with the metaclass.
        /// </summary>
        public void Free()
        {
            Borland.Delphi.TObjectHelper.Free(this);
        }

        [return:Borland.Delphi.TAliasType(typeof(Borland.Delphi.DelphiClass))]
        public Borland.Delphi.DelphiClass ClassType()
        {
            return Borland.Delphi.TObjectHelper.ClassType(this);
        }

        /// <summary>
        /// Class-level methods are static and take the metaclass as Self in place of a class
        /// reference; each body only forwards to the TObjectHelper method of the same name.
        /// </summary>
        [Borland.Delphi.TMethodAttribute(4u)]
        public static string ClassName(FileTextDeviceFactory.FileTextDeviceFactoryMetaclass Self)
        {
            return Borland.Delphi.TObjectHelper.ClassName(Self);
        }

        [Borland.Delphi.TMethodAttribute(4u)]
        public static bool ClassNameIs(FileTextDeviceFactory.FileTextDeviceFactoryMetaclass Self, [System.Runtime.InteropServices.In] string Name)
        {
            return Borland.Delphi.TObjectHelper.ClassNameIs(Self, Name);
        }

        [Borland.Delphi.TMethodAttribute(4u)]
        [return:Borland.Delphi.TAliasType(typeof(Borland.Delphi.DelphiClass))]
        public static Borland.Delphi.DelphiClass ClassParent(FileTextDeviceFactory.FileTextDeviceFactoryMetaclass Self)
        {
            return Borland.Delphi.TObjectHelper.ClassParent(Self);
        }

        [Borland.Delphi.TMethodAttribute(4u)]
        public static System.Type ClassInfo(FileTextDeviceFactory.FileTextDeviceFactoryMetaclass Self)
        {
            return Borland.Delphi.TObjectHelper.ClassInfo(Self);
        }

        [Borland.Delphi.TMethodAttribute(4u)]
        public static bool InheritsFrom(FileTextDeviceFactory.FileTextDeviceFactoryMetaclass Self, Borland.Delphi.DelphiClass AClass)
        {
            return Borland.Delphi.TObjectHelper.InheritsFrom(Self, AClass);
        }

        /// <summary>
        /// MethodAddress returns a reflection MemberInfo looked up by name, and MethodName performs
        /// the reverse mapping; both are resolved through the metaclass passed as Self.
        /// </summary>
        [Borland.Delphi.TMethodAttribute(4u)]
        public static System.Reflection.MemberInfo MethodAddress(FileTextDeviceFactory.FileTextDeviceFactoryMetaclass Self, [System.Runtime.InteropServices.In] string AName)
        {
            return Borland.Delphi.TObjectHelper.MethodAddress(Self, AName);
        }

        [Borland.Delphi.TMethodAttribute(4u)]
        public static string MethodName(FileTextDeviceFactory.FileTextDeviceFactoryMetaclass Self, System.Reflection.MemberInfo ACode)
        {
            return Borland.Delphi.TObjectHelper.MethodName(Self, ACode);
        }

        /// <summary>
        /// FieldAddress and Dispatch act on this instance and pass it to TObjectHelper; Dispatch
        /// takes Message by ref, so the helper may replace the caller's object.
        /// </summary>
        public object FieldAddress([System.Runtime.InteropServices.In] string AName)
        {
            return Borland.Delphi.TObjectHelper.FieldAddress(this, AName);
        }

        public void Dispatch(ref object Message)
        {
            Borland.Delphi.TObjectHelper.Dispatch(this, ref Message);
        }

        /// <summary>
        /// Ensures the System unit is initialized before any factory instance exists, which matters
        /// because Open reads Units.System.AnsiEncoding.
        /// </summary>
        static FileTextDeviceFactory()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Borland.Delphi.Units.System).TypeHandle);
        }

        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class FileTextDeviceFactoryMetaclass : Borland.Delphi.DelphiClass
        {
            /// <summary>
            /// The single shared metaclass for the factory, set by the static constructor below.
            /// </summary>
            public static FileTextDeviceFactory.FileTextDeviceFactoryMetaclass FileTextDeviceFactoryInstance;

            public FileTextDeviceFactoryMetaclass()
            {
                this.FInstanceTypeHandle = typeof(FileTextDeviceFactory).TypeHandle;
            }

            static FileTextDeviceFactoryMetaclass()
            {
                FileTextDeviceFactory.FileTextDeviceFactoryMetaclass.FileTextDeviceFactoryInstance = new FileTextDeviceFactory.FileTextDeviceFactoryMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(FileTextDeviceFactory).TypeHandle);
            }

            /// <summary>
            /// Only a parameterless CreateInstance exists because the factory has only the default
            /// constructor.
            /// </summary>
            public virtual object CreateInstance()
            {
                return new FileTextDeviceFactory();
            }
        }
    }
}

namespace EkRtfCons
{
    using System;

    /// <summary>
    /// LayoutKind.Auto lets the runtime reorder fields, so this struct cannot be marshaled to
    /// unmanaged code that expects a fixed field order; it is for managed use only.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto)]
    public struct EkBaseFormatIDs
    {
        public System.Int32 id;
        public System.String name;
        public System.Int32 argmin;
        public System.Int32 argmax;
        public EkRtfCons.EkFormatArgType argtype;
        public System.Boolean isfloat;
        public EkRtfCons.EkFloatFormat floatformat;

        /// <summary>
        /// Running the EkRtfCons unit's class constructor here ties first use of this struct's
        /// statics to that unit's initialization.
        /// </summary>
        static EkBaseFormatIDs()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }
    }

    /// <summary>
    /// EkIdentMapEntry has the same two fields as ValuePair below, but the two are distinct types:
    /// converting between them means copying Value and Name field by field.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto)]
    public struct EkIdentMapEntry
    {
        public System.Int32 Value;
        public System.String Name;

        static EkIdentMapEntry()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }
    }

    /// <summary>
    /// Holds the same id, name, argmin and argmax fields as EkBaseFormatIDs, with ResultType in
    /// place of the argument-type and float-format fields.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto)]
    public struct EKBaseFunctionIDs
    {
        public System.Int32 id;
        public System.String name;
        public System.Int32 argmin;
        public System.Int32 argmax;
        public EkRtfCons.EkUDFResultType ResultType;

        static EKBaseFunctionIDs()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }
    }

    /// <summary>
    /// A plain value-and-name record; as a struct it is copied on assignment, so changing a copy
    /// leaves the original entry unchanged.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto)]
    public struct ValuePair
    {
        public System.Int32 Value;
        public System.String Name;

        static ValuePair()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }
    }

    /// <summary>
    /// Derives from System.Exception directly, so it is caught by neither ERuntimeError handlers
    /// nor handlers for the other EkRtfCons exceptions unless they catch Exception.
    /// </summary>
    [Borland.Delphi.TUnitName("EkRtfCons")]
    public class EBadRtfFormat : System.Exception
    {
        static EBadRtfFormat()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }

        public EBadRtfFormat()
        {
        }

        public EBadRtfFormat(string message) :
            base(message)
        {
        }

        public EBadRtfFormat(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class BadRtfFormatMetaclass : Borland.Delphi.DelphiClass
        {
            public static EBadRtfFormat.BadRtfFormatMetaclass BadRtfFormatInstance;

            public BadRtfFormatMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EBadRtfFormat).TypeHandle;
            }

            /// <summary>
            /// The shared instance is set first, then EBadRtfFormat's static constructor runs,
            /// which forces the EkRtfCons unit's class constructor.
            /// </summary>
            static BadRtfFormatMetaclass()
            {
                EBadRtfFormat.BadRtfFormatMetaclass.BadRtfFormatInstance = new EBadRtfFormat.BadRtfFormatMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.EBadRtfFormat).TypeHandle);
            }

            public virtual object CreateInstance()
            {
                return new EBadRtfFormat();
            }

            public virtual object CreateInstance(string message)
            {
                return new EBadRtfFormat(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EBadRtfFormat(message, innerException);
            }
        }
    }

    /// <summary>
    /// EIOError is separate from the Borland.Delphi runtime errors above; a handler for
    /// ERuntimeError or EEndOfFile does not catch it.
    /// </summary>
    [Borland.Delphi.TUnitName("EkRtfCons")]
    public class EIOError : System.Exception
    {
        static EIOError()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }

        public EIOError()
        {
        }

        public EIOError(string message) :
            base(message)
        {
        }

        public EIOError(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class IOErrorMetaclass : Borland.Delphi.DelphiClass
        {
            public static EIOError.IOErrorMetaclass IOErrorInstance;

            public IOErrorMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EIOError).TypeHandle;
            }

            /// <summary>
            /// Same order as the other metaclasses: store IOErrorInstance, then run EIOError's
            /// static constructor.
            /// </summary>
            static IOErrorMetaclass()
            {
                EIOError.IOErrorMetaclass.IOErrorInstance = new EIOError.IOErrorMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.EIOError).TypeHandle);
            }

            public virtual object CreateInstance()
            {
                return new EIOError();
            }

            public virtual object CreateInstance(string message)
            {
                return new EIOError(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EIOError(message, innerException);
            }
        }
    }

    /// <summary>
    /// Same constructor set and metaclass pattern as EBadRtfFormat, with its own shared
    /// IllegalScanUseInstance.
    /// </summary>
    [Borland.Delphi.TUnitName("EkRtfCons")]
    public class EIllegalScanUse : System.Exception
    {
        static EIllegalScanUse()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }

        public EIllegalScanUse()
        {
        }

        public EIllegalScanUse(string message) :
            base(message)
        {
        }

        public EIllegalScanUse(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class IllegalScanUseMetaclass : Borland.Delphi.DelphiClass
        {
            public static EIllegalScanUse.IllegalScanUseMetaclass IllegalScanUseInstance;

            public IllegalScanUseMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EIllegalScanUse).TypeHandle;
            }

            static IllegalScanUseMetaclass()
            {
                EIllegalScanUse.IllegalScanUseMetaclass.IllegalScanUseInstance = new EIllegalScanUse.IllegalScanUseMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.EIllegalScanUse).TypeHandle);
            }

            public virtual object CreateInstance()
            {
                return new EIllegalScanUse();
            }

            public virtual object CreateInstance(string message)
            {
                return new EIllegalScanUse(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EIllegalScanUse(message, innerException);
            }
        }
    }

    /// <summary>
    /// A separate exception type so that callers can catch this failure apart from EIllegalScanUse
    /// and EIllegalIFUse; all three derive directly from System.Exception.
    /// </summary>
    [Borland.Delphi.TUnitName("EkRtfCons")]
    public class EIllegalFunctionUse : System.Exception
    {
        static EIllegalFunctionUse()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }

        public EIllegalFunctionUse()
        {
        }

        public EIllegalFunctionUse(string message) :
            base(message)
        {
        }

        public EIllegalFunctionUse(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class IllegalFunctionUseMetaclass : Borland.Delphi.DelphiClass
        {
            public static EIllegalFunctionUse.IllegalFunctionUseMetaclass IllegalFunctionUseInstance;

            public IllegalFunctionUseMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EIllegalFunctionUse).TypeHandle;
            }

            static IllegalFunctionUseMetaclass()
            {
                EIllegalFunctionUse.IllegalFunctionUseMetaclass.IllegalFunctionUseInstance = new EIllegalFunctionUse.IllegalFunctionUseMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.EIllegalFunctionUse).TypeHandle);
            }

            public virtual object CreateInstance()
            {
                return new EIllegalFunctionUse();
            }

            public virtual object CreateInstance(string message)
            {
                return new EIllegalFunctionUse(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EIllegalFunctionUse(message, innerException);
            }
        }
    }

    /// <summary>
    /// The last of the EkRtfCons exceptions; like the others, its static constructor forces the
    /// EkRtfCons unit's class constructor before first use.
    /// </summary>
    [Borland.Delphi.TUnitName("EkRtfCons")]
    public class EIllegalIFUse : System.Exception
    {
        static EIllegalIFUse()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }

        public EIllegalIFUse()
        {
        }

        public EIllegalIFUse(string message) :
            base(message)
        {
        }

        public EIllegalIFUse(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        [System.Runtime.InteropServices.ComVisibleAttribute(false), System.CLSCompliantAttribute(false)]
        public class IllegalIFUseMetaclass : Borland.Delphi.DelphiClass
        {
            public static EIllegalIFUse.IllegalIFUseMetaclass IllegalIFUseInstance;

            public IllegalIFUseMetaclass()
            {
                this.FInstanceTypeHandle = typeof(EIllegalIFUse).TypeHandle;
            }

            static IllegalIFUseMetaclass()
            {
                EIllegalIFUse.IllegalIFUseMetaclass.IllegalIFUseInstance = new EIllegalIFUse.IllegalIFUseMetaclass();
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.EIllegalIFUse).TypeHandle);
            }

            public virtual object CreateInstance()
            {
                return new EIllegalIFUse();
            }

            public virtual object CreateInstance(string message)
            {
                return new EIllegalIFUse(message);
            }

            public virtual object CreateInstance(string message, System.Exception innerException)
            {
                return new EIllegalIFUse(message, innerException);
            }
        }
    }

    /// <summary>
    /// All five fields are Int32, so a default EkFieldFormat has every field set to zero until code
    /// assigns them.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto)]
    public struct EkFieldFormat
    {
        public System.Int32 fmtnumber;
        public System.Int32 precision;
        public System.Int32 decimals;
        public System.Int32 ImgFmt;
        public System.Int32 NDtStr;

        static EkFieldFormat()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }
    }

    /// <summary>
    /// Width is a Single, so it can hold fractional values, while ColorIndex is a UInt16 limited to
    /// 0 through 65535.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto)]
    public struct EkImageBorder
    {
        public EkRtfCons.EkImageBorderType BrType;
        public System.Single Width;
        public System.UInt16 ColorIndex;

        static EkImageBorder()
        {
            System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(EkRtfCons.Units.EkRtfCons).TypeHandle);
        }
    }

    /// <summary>
    /// Declares no members and, unlike every other type here, has no static constructor, so
    /// creating or referencing it does not force either unit's class constructor; only its base
    /// type gives it meaning.
    /// </summary>
    public class RtfTypeModifier : Borland.Delphi.TUniqueTypeModifier
    {
    }
}
