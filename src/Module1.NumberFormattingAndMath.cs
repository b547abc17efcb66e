internal partial class Module1 {
    /// <summary>
    /// Returns the fixed length 3 without reading through arg. This agrees with the by-value uint
    /// overload further down.
    /// </summary>
    internal static unsafe ulong StaticLength(uint* arg) {
        return 3ul;
    }
    /// <summary>
    /// Each Forward overload hands back the pointer it was given, unchanged.
    /// </summary>
    internal static unsafe fmt.aif* Forward(fmt.aif* _Arg) {
        return _Arg;
    }
    internal static unsafe fmt.@internal.amf* Forward(fmt.@internal.amf* _Arg) {
        return _Arg;
    }
    internal static unsafe fmt.aii* Forward(fmt.aii* _Arg) {
        return _Arg;
    }
    internal static unsafe fmt.@internal.amg* Forward(fmt.@internal.amg* _Arg) {
        return _Arg;
    }
    /// <summary>
    /// Performs no checking, so any pair of pointers is accepted, including a reversed pair.
    /// </summary>
    internal static unsafe void VerifyRange(sbyte** _First, sbyte** _Last) {
    }
    /// <summary>
    /// Delegates to CopyUnchecked. The result is whatever pointer that call returns for the
    /// destination.
    /// </summary>
    internal static unsafe sbyte* Copy(sbyte* _First, sbyte* _Last, sbyte* _Dest) {
        return CopyUnchecked(_First, _Last, _Dest);
    }
    /// <summary>
    /// Passes a default NoThousandsSep, so digits are written with no grouping. The InsertSeparator
    /// overloads for that type do nothing.
    /// </summary>
    internal static unsafe void FormatDecimal(sbyte* buffer, uint value, uint num_digits) {
        fmt.@internal.NoThousandsSep a;
        FormatDecimal(buffer, value, num_digits, a);
    }
    internal static unsafe std.akv* Forward(std.akv* _Arg) {
        return _Arg;
    }
    internal static unsafe std.akx* Forward(std.akx* _Arg) {
        return _Arg;
    }
    internal static unsafe void FormatDecimal(char* buffer, uint value, uint num_digits) {
        fmt.@internal.NoThousandsSep a;
        FormatDecimal(buffer, value, num_digits, a);
    }
    /// <summary>
    /// Reads the pointer stored at _Val. SeekTo below does the reverse and overwrites *_It with
    /// *_UIt.
    /// </summary>
    internal static unsafe char* Dereference(char** _Val) {
        return *_Val;
    }
    internal static unsafe void SeekTo(char** _It, char** _UIt) {
        *_It = *_UIt;
    }
    internal static unsafe sbyte* Dereference(sbyte** _Val) {
        return *_Val;
    }
    internal static unsafe void SeekTo(sbyte** _It, sbyte** _UIt) {
        *_It = *_UIt;
    }
    /// <summary>
    /// Returns true when value is at most int.MaxValue (2147483647). The bool is marshaled as a
    /// single byte, as on every bool-returning method here.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool FitsInInt(ulong value) {
        int a;
        if (value > 2147483647ul) {
            a = 0;
        } else {
            a = 1;
        }
        return (byte)a != 0;
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool FitsInInt(uint value) {
        int a;
        if (value > 2147483647u) {
            a = 0;
        } else {
            a = 1;
        }
        return (byte)a != 0;
    }
    /// <summary>
    /// Adds 2^31 to map the int range [-2147483648, 2147483647] onto [0, 4294967295], so a single
    /// unsigned compare checks both ends.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool FitsInInt(long value) {
        int a;
        // Example: -1 becomes 2147483647 and fits. 2147483648 becomes 4294967296 and fails.
        // -2147483649 becomes -1, which as ulong is 2^64-1 and fails.
        if ((ulong)(value + 2147483648L) > 4294967295ul) {
            a = 0;
        } else {
            a = 1;
        }
        return (byte)a != 0;
    }
    /// <summary>
    /// Unsigned values cannot be negative, so this overload and the uint and bool overloads always
    /// return false.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegative(ulong value) {
        return false;
    }
    internal static unsafe void FormatDecimal(char* buffer, ulong value, uint num_digits) {
        fmt.@internal.NoThousandsSep a;
        FormatDecimal(buffer, value, num_digits, a);
    }
    internal static unsafe void FormatDecimal(sbyte* buffer, ulong value, uint num_digits) {
        fmt.@internal.NoThousandsSep a;
        FormatDecimal(buffer, value, num_digits, a);
    }
    internal static uint ToUnsigned(uint value) {
        return value;
    }
    /// <summary>
    /// A floating-point width is rejected through ReportError, with the handler reinterpreted as a
    /// WidthHandler. The 0 is returned only if ReportError comes back. HandlePrecision follows the
    /// same path.
    /// </summary>
    internal static unsafe uint HandleWidth(fmt.amn* a, double A_0) {
        ReportError((fmt.l.WidthHandler*)a);
        return 0u;
    }
    internal static unsafe uint HandlePrecision(fmt.amn* a, double A_0) {
        ReportError((fmt.l.WidthHandler*)a);
        return 0u;
    }
    internal static unsafe void Destroy(std.amu* a) {
    }
    internal static unsafe void Destroy(std.amv* a) {
    }
    /// <summary>
    /// Returns the fixed length 10 and never reads A_0.
    /// </summary>
    internal static unsafe ulong StaticLength(sbyte* A_0) {
        return 10ul;
    }
    internal static ulong StaticLength(uint A_0) {
        return 3ul;
    }
    internal static unsafe void Destroy(std.aks* a, std.akv* A_0, std.akv* A_1) {
    }
    /// <summary>
    /// The largest element count Allocate accepts. Any count above it makes _Count * 40 exceed
    /// ulong.MaxValue, since 461168601842738791 * 40 is greater than 2^64-1.
    /// </summary>
    internal static unsafe ulong MaxSize(std.aks* a) {
        return 461168601842738790ul;
    }
    internal static unsafe void Destroy(std.akt* a, std.akx* A_0, std.akx* A_1) {
    }
    internal static unsafe ulong MaxSize(std.akt* a) {
        return 461168601842738790ul;
    }
    /// <summary>
    /// An iterator holds a single pointer in its first 8 bytes. Two iterators are unequal exactly
    /// when those pointers differ, and AreEqual is the inverse test.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.amw* a, std.amw* _Right) {
        return *(long*)a != *(long*)_Right;
    }
    /// <summary>
    /// Advances the stored pointer by 40 bytes, one element. This matches the 40 bytes per element
    /// that Allocate reserves.
    /// </summary>
    internal static unsafe std.amw* Increment(std.amw* a) {
        *(long*)a = *(long*)a + 40L;
        return a;
    }
    /// <summary>
    /// Returns the element pointer held in the iterator's first 8 bytes.
    /// </summary>
    internal static unsafe std.akx* Dereference(std.amw* a) {
        return *(std.akx**)a;
    }
    internal static unsafe std.aku* GetAllocator(std.aks* a) {
        return (std.aku*)a;
    }
    internal static unsafe ulong MaxSize(std.aku* A_0) {
        return 461168601842738790ul;
    }
    internal static unsafe std.akw* GetAllocator(std.akt* a) {
        return (std.akw*)a;
    }
    /// <summary>
    /// Copies the container's first 8 bytes, its first element pointer, into the iterator b, then
    /// returns b.
    /// </summary>
    internal static unsafe std.amw* Begin(std.akt* a, std.amw* b) {
        *(long*)b = *(long*)a;
        return b;
    }
    internal static unsafe ulong MaxSize(std.akw* A_0) {
        return 461168601842738790ul;
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.amw* a, std.amw* _Right) {
        return *(long*)a == *(long*)_Right;
    }
    /// <summary>
    /// Stores _Parg as the iterator's pointer. No other state is set.
    /// </summary>
    internal static unsafe std.amw* ConstructIterator(std.amw* a, std.akx* _Parg, std._Container_base0* _Pvector) {
        *(std.akx**)a = _Parg;
        return a;
    }
    /// <summary>
    /// The allocator is taken at the container's own address by reinterpreting the pointer, so no
    /// separate allocator field is read.
    /// </summary>
    internal static unsafe std.aku* GetAllocator(std.aky* a) {
        return (std.aku*)a;
    }
    internal static unsafe std.akw* GetAllocator(std.akz* a) {
        return (std.akw*)a;
    }
    internal static unsafe void VerifyCompatible(std.amw* a, std.amw* _Right) {
    }
    /// <summary>
    /// Returns the raw pointer held at _It.
    /// </summary>
    internal static unsafe sbyte* UnwrapOffset(sbyte** _It, ulong _Off) {
        return *_It;
    }
    internal static unsafe char* UnwrapOffset(char** _It, ulong _Off) {
        return *_It;
    }
    internal static unsafe char** Forward(char** _Arg) {
        return _Arg;
    }
    internal static unsafe sbyte** Forward(sbyte** _Arg) {
        return _Arg;
    }
    internal static unsafe sbyte* Unwrap(sbyte** _Val) {
        return *_Val;
    }
    /// <summary>
    /// Reads the count through the pointer and defers to the by-value Allocate, which does the cap
    /// check and picks the allocator.
    /// </summary>
    internal static unsafe std.akv* Allocate(std.aku* _Al, ulong* _Count) {
        return Allocate(_Al, *_Count);
    }
    internal static unsafe std.akv* Unfancy(std.akv* _Ptr) {
        return _Ptr;
    }
    internal static unsafe std.akv* Dereference(std.akv** _It) {
        return *_It;
    }
    internal static unsafe std.akx* Allocate(std.akw* _Al, ulong* _Count) {
        return Allocate(_Al, *_Count);
    }
    internal static unsafe std.akx* Unfancy(std.akx* _Ptr) {
        return _Ptr;
    }
    internal static unsafe std.akx* Dereference(std.akx** _It) {
        return *_It;
    }
    /// <summary>
    /// Uses the sbyte-to-char CopyUnchecked overload, so the source is narrow and the destination
    /// wide.
    /// </summary>
    internal static unsafe char* Copy(sbyte* _First, sbyte* _Last, char* _Dest) {
        return CopyUnchecked(_First, _Last, _Dest);
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegative([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value) {
        return false;
    }
    internal static unsafe char* Copy(char* _First, char* _Last, char* _Dest) {
        return CopyUnchecked(_First, _Last, _Dest);
    }
    internal static unsafe char* Unwrap(char** _It) {
        return *_It;
    }
    /// <summary>
    /// Subtracts the two stored addresses in bytes and shifts right by 1 because a char is 2 bytes.
    /// Example: addresses 10 bytes apart give 5.
    /// </summary>
    internal static unsafe long Distance(char** _First, char** _Last) {
        return *(long*)_Last - *(long*)_First >> 1;
    }
    /// <summary>
    /// Writes nothing and leaves the output pointer at A_0 unchanged. The sbyte overload below
    /// behaves the same way.
    /// </summary>
    internal static unsafe void FormatFloat(fmt.aja* a, char** A_0, double A_1) {
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegative(uint value) {
        return false;
    }
    /// <summary>
    /// Only the signed overloads (this one and IsNegativeValue(long)) can report true.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegative(long value) {
        return value < 0L;
    }
    internal static unsafe void FormatFloat(fmt.aiz* a, sbyte** A_0, double A_1) {
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegativeValue(ulong A_0) {
        return false;
    }
    internal static unsafe void VerifyRange(sbyte* _First, sbyte* _Last) {
    }
    internal static unsafe void VerifyRange(char* _First, char* _Last) {
    }
    internal static unsafe std.alw* AddressOf(std.alw* _Val) {
        return _Val;
    }
    internal static unsafe void Destroy(std.anb* a) {
    }
    internal static unsafe void Destroy(std.anc* a) {
    }
    /// <summary>
    /// Turns an element count into a byte size at 40 bytes per element and picks an allocation path
    /// by size.
    /// </summary>
    internal static unsafe std.akv* Allocate(std.aku* a, ulong _Count) {
        // Checked before the multiply so that the byte count cannot wrap around.
        if (_Count > 461168601842738790ul) {
            ThrowBadArrayLength();
        }
        ulong b = _Count * 40ul;
        void* c;
        // A zero count yields null and no call to any allocator.
        if (b == 0ul) {
            c = null;
        } else if (b >= 4096ul) {
            c = AllocateAligned(b);
        } else {
            c = @new(b);
        }
        return (std.akv*)c;
    }
    /// <summary>
    /// Same rule as the aku overload, with the same 40-byte element size and cap, returning akx
    /// elements.
    /// </summary>
    internal static unsafe std.akx* Allocate(std.akw* a, ulong _Count) {
        if (_Count > 461168601842738790ul) {
            ThrowBadArrayLength();
        }
        ulong b = _Count * 40ul;
        void* c;
        if (b == 0ul) {
            c = null;
        } else if (b >= 4096ul) {
            c = AllocateAligned(b);
        } else {
            c = @new(b);
        }
        return (std.akx*)c;
    }
    internal static unsafe char** Move(char** _Arg) {
        return _Arg;
    }
    internal static unsafe char* Forward(char* _Arg) {
        return _Arg;
    }
    /// <summary>
    /// Copies one 2-byte char. Assign and AssignChar do the same for char, and the sbyte versions
    /// copy one byte.
    /// </summary>
    internal static unsafe void Construct(char* _Obj, char* a) {
        *(ushort*)_Obj = *(ushort*)a;
    }
    internal static unsafe sbyte* Forward(sbyte* _Arg) {
        return _Arg;
    }
    internal static unsafe void Construct(sbyte* _Obj, sbyte* a) {
        *_Obj = *a;
    }
    internal static unsafe sbyte* Move(sbyte* _Arg) {
        return _Arg;
    }
    internal static unsafe void Assign(sbyte* _Obj, sbyte* a) {
        *_Obj = *a;
    }
    /// <summary>
    /// Inserts nothing, which is why FormatDecimal with NoThousandsSep produces ungrouped digits.
    /// </summary>
    internal static unsafe void InsertSeparator(fmt.@internal.NoThousandsSep* a, sbyte* A_0) {
    }
    internal static unsafe std.akv* AddressOf(std.akv* _Val) {
        return _Val;
    }
    internal static unsafe std.akv* Unwrap(std.akv** _Val) {
        return *_Val;
    }
    internal static unsafe std.akx* AddressOf(std.akx* _Val) {
        return _Val;
    }
    internal static unsafe std.akx* Unwrap(std.akx** _Val) {
        return *_Val;
    }
    internal static unsafe void InsertSeparator(fmt.@internal.NoThousandsSep* a, char* A_0) {
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegativeValue([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool A_0) {
        return false;
    }
    internal static unsafe void VerifyRange(char** _First, char** _Last) {
    }
    /// <summary>
    /// The char copy is delegated in full to CopyMemory, and its return value is passed back.
    /// </summary>
    internal static unsafe char* CopyUnchecked(char* _First, char* _Last, char* _Dest) {
        return CopyMemory(_First, _Last, _Dest);
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegativeValue(uint A_0) {
        return false;
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsNegativeValue(long value) {
        return value < 0L;
    }
    internal static unsafe char* Move(char* _Arg) {
        return _Arg;
    }
    internal static unsafe void Assign(char* _Obj, char* a) {
        *(ushort*)_Obj = *(ushort*)a;
    }
    internal static unsafe char* AddressOf(char* _Val) {
        return _Val;
    }
    internal static unsafe std.akv** Move(std.akv** _Arg) {
        return _Arg;
    }
    internal static unsafe std.akx** Move(std.akx** _Arg) {
        return _Arg;
    }
    internal static unsafe char* GetValue(char** _Val) {
        return *_Val;
    }
    /// <summary>
    /// Widens a signed byte to a char. In an unchecked context a negative byte is sign-extended, so
    /// -1 becomes 0xFFFF, not 0x00FF.
    /// </summary>
    internal static unsafe void Construct(char* _Obj, sbyte* a) {
        *(ushort*)_Obj = (ushort)(*a);
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, bb.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    /// <summary>
    /// Single-precision wrappers that forward to the matching C float math function.
    /// </summary>
    internal static float acos(float _Xx) {
        return acosf(_Xx);
    }
    internal static float asin(float _Xx) {
        return asinf(_Xx);
    }
    internal static float atan(float _Xx) {
        return atanf(_Xx);
    }
    internal static float cos(float _Xx) {
        return cosf(_Xx);
    }
    /// <summary>
    /// Takes the absolute value in double and narrows back. For a float input this gives the exact
    /// float magnitude.
    /// </summary>
    internal static float fabs(float _Xx) {
        return (float)System.Math.Abs((double)_Xx);
    }
    internal static float log(float _Xx) {
        return logf(_Xx);
    }
    internal static float tan(float _Xx) {
        return tanf(_Xx);
    }
    /// <summary>
    /// Computes pi in single precision as 4 * atan(1).
    /// </summary>
    internal static void InitMathPi() {
        float a = atanf(1f);
        MathPi = a * 4f;
    }
    /// <summary>
    /// Reads MathPi, so InitMathPi must run first or this stores half of whatever MathPi already
    /// holds.
    /// </summary>
    internal static void InitMathHalfPi() {
        MathHalfPi = MathPi * 0.5f;
    }
    internal static float ACos(float r) {
        float a = acosf(r);
        return a;
    }
    internal static float ASin(float r) {
        float a = asinf(r);
        return a;
    }
    internal static float ATan(float r) {
        float a = atanf(r);
        return a;
    }
    internal static float Sin(float r) {
        float a = sinf(r);
        return a;
    }
    internal static float Cos(float r) {
        float a = cosf(r);
        return a;
    }
    internal static float Tan(float r) {
        float a = tanf(r);
        return a;
    }
    internal static float Sqrt(float r) {
        float a = sqrtf(r);
        return a;
    }
    /// <summary>
    /// Computes 1 / sqrt(r) with the division in double. r = 0 gives sqrt 0, and 1/0 in double is
    /// +Infinity.
    /// </summary>
    internal static float ReciprocalSqrt(float r) {
        float a = sqrtf(r);
        return (float)(1d / a);
    }
    /// <summary>
    /// Uses the same exact computation as ReciprocalSqrt, with no approximation.
    /// </summary>
    internal static float ReciprocalSqrtFast(float r) {
        float a = sqrtf(r);
        return (float)(1d / a);
    }
    /// <summary>
    /// Returns the raw rand() value as a float, not scaled into [0, 1].
    /// </summary>
    internal static float Random() {
        return rand();
    }
    internal static float RandomMax() {
        return 32767f;
    }
    internal static float Log(float r) {
        float a = logf(r);
        return a;
    }
    internal static unsafe Ogre.Vector2* ConstructVector2(Ogre.Vector2* a) {
        return a;
    }
    /// <summary>
    /// Pi is computed in double with System.Math.Atan and then narrowed to float.
    /// </summary>
    internal static void InitPi() {
        Pi = (float)(System.Math.Atan(1d) * 4d);
    }
    /// <summary>
    /// InitTwoPi, InitHalfPi, InitDegToRad and InitRadToDeg all read Pi, so InitPi must run before
    /// them.
    /// </summary>
    internal static void InitTwoPi() {
        TwoPi = Pi * 2f;
    }
    internal static void InitHalfPi() {
        HalfPi = Pi * 0.5f;
    }
    internal static void InitDegToRad() {
        DegToRad = Pi / 180f;
    }
    internal static void InitRadToDeg() {
        RadToDeg = (float)(180d / Pi);
    }
    /// <summary>
    /// Stores the natural logarithm of 2, about 0.693.
    /// </summary>
    internal static void InitLog2() {
        Log2Value = logf(2f);
    }
    /// <summary>
    /// Sets state shared by the whole program: degrees become the current unit, and the size, scale
    /// factor and buffers of the sine and tangent tables are set up before BuildTrigTables fills
    /// them.
    /// </summary>
    internal static unsafe Ogre.Math* ConstructMath(Ogre.Math* a, uint trigTableSize) {
        CurrentAngleUnit = Ogre.Math.AngleUnit.AU_DEGREE;
        TrigTableSize = (int)trigTableSize;
        // Table entries per radian. It reads TwoPi, so InitTwoPi must already have run. Example: a
        // size of 4096 gives about 651.9.
        TrigTableFactor = (float)((double)(float)(int)trigTableSize / (double)TwoPi);
        // Four bytes per float entry. Both tables are static, so a later ConstructMath replaces
        // the pointers used by every caller.
        SineTable = (float*)malloc((ulong)(int)trigTableSize * 4ul);
        TangentTable = (float*)malloc((ulong)TrigTableSize * 4ul);
        // The buffers must exist before this call, because BuildTrigTables receives only the Math
        // pointer and works on the static tables.
        BuildTrigTables(a);
        return a;
    }
    /// <summary>
    /// Frees the two static tables that ConstructMath allocated. Table lookups must not run after
    /// this call.
    /// </summary>
    internal static unsafe void DestroyMath(Ogre.Math* a) {
        free((void*)SineTable);
        free((void*)TangentTable);
    }
    /// <summary>
    /// Returns 1 for positive, 0 for zero and -1 for negative input.
    /// </summary>
    internal static int Sign(int iValue) {
        int a;
        if (iValue > 0) {
            a = 1;
        } else {
            int b = -1;
            if (iValue >= 0) {
                // Reached only for zero. ~(-1) is 0, so b becomes 0.
                b = ~b;
            }
            a = b;
        }
        return a;
    }
    /// <summary>
    /// Input is clamped: values at or above 1 give 0 and values at or below -1 give Pi. NaN fails
    /// the first comparison and also gives Pi.
    /// </summary>
    internal static unsafe Ogre.Radian* ACos(Ogre.Radian* a, float fValue) {
        if (-1d < fValue) {
            if (fValue < 1f) {
                *(float*)a = acosf(fValue);
                return a;
            }
            *(float*)a = 0f;
            return a;
        }
        *(float*)a = Pi;
        return a;
    }
    /// <summary>
    /// Values at or above 1 give HalfPi. Values at or below -1, and NaN, give -HalfPi.
    /// </summary>
    internal static unsafe Ogre.Radian* ASin(Ogre.Radian* a, float fValue) {
        if (-1d < fValue) {
            if (fValue < 1f) {
                *(float*)a = asinf(fValue);
                return a;
            }
            *(float*)a = HalfPi;
            return a;
        }
        *(float*)a = -HalfPi;
        return a;
    }
    /// <summary>
    /// NaN fails both comparisons and yields 0.
    /// </summary>
    internal static float Sign(float fValue) {
        if (fValue > 0f) {
            return 1f;
        }
        if (fValue < 0f) {
            return -1f;
        }
        return 0f;
    }
    internal static float InvSqrt(float fValue) {
        float a = sqrtf(fValue);
        return (float)(1d / a);
    }
    /// <summary>
    /// Scales rand() by the same 32767 that RandomMax returns, so the result lies in [0, 1] as long
    /// as rand() stays within 0..32767.
    /// </summary>
    internal static float UnitRandom() {
        return rand() / 32767f;
    }
    /// <summary>
    /// Maps the unit value linearly onto the range. Example: low 2, high 6 and a unit value of 0.5
    /// give 4. Swapped bounds still give a value between them.
    /// </summary>
    internal static float RangeRandom(float fLow, float fHigh) {
        return (float)(UnitRandom() * ((double)fHigh - (double)fLow) + fLow);
    }
    /// <summary>
    /// Maps [0, 1] to [-1, 1]. Example: 0.25 gives -0.5.
    /// </summary>
    internal static float SymmetricRandom() {
        return (float)(UnitRandom() * 2d - 1d);
    }
    /// <summary>
    /// Changes a single static setting that every angle-unit conversion below reads.
    /// </summary>
    internal static void SetAngleUnit(Ogre.Math.AngleUnit unit) {
        CurrentAngleUnit = unit;
    }
    internal static Ogre.Math.AngleUnit GetAngleUnit() {
        return CurrentAngleUnit;
    }
    /// <summary>
    /// Converts only when the unit is degrees. Any other unit passes the value through. Example:
    /// 180 in degree mode gives Pi.
    /// </summary>
    internal static float AngleUnitsToRadians(float units) {
        if (CurrentAngleUnit == Ogre.Math.AngleUnit.AU_DEGREE) {
            return (float)((double)DegToRad * (double)units);
        }
        return units;
    }
    internal static float RadiansToAngleUnits(float radians) {
        if (CurrentAngleUnit == Ogre.Math.AngleUnit.AU_DEGREE) {
            return (float)((double)RadToDeg * (double)radians);
        }
        return radians;
    }
    /// <summary>
    /// Converts only in radian mode, using RadToDeg. Example: Pi in radian mode gives 180, while in
    /// degree mode the input is returned as-is.
    /// </summary>
    internal static float AngleUnitsToDegrees(float units) {
        if (CurrentAngleUnit == Ogre.Math.AngleUnit.AU_RADIAN) {
            return (float)((double)RadToDeg * (double)units);
        }
        return units;
    }
    internal static float DegreesToAngleUnits(float degrees) {
        if (CurrentAngleUnit == Ogre.Math.AngleUnit.AU_RADIAN) {
            return (float)((double)DegToRad * (double)degrees);
        }
        return degrees;
    }
    /// <summary>
    /// True when |b - a| &lt;= tolerance, inclusive. Example: 1.0 and 1.05 with tolerance 0.1 give
    /// true. A NaN difference gives false.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool RealEqual(float a, float b, float tolerance) {
        if ((double)(float)System.Math.Abs((double)(float)((double)b - (double)a)) <= (double)tolerance) {
            return true;
        }
        return false;
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, am.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    internal static float Epsilon() {
        return 1.1920929e-07f;
    }
    internal static float atan2(float _Yx, float _Xx) {
        return atan2f(_Yx, _Xx);
    }
    internal static float Abs(float fValue) {
        return (float)System.Math.Abs((double)fValue);
    }
    /// <summary>
    /// Writes atan2f(fY, fX) into the Radian's float and returns the same pointer.
    /// </summary>
    internal static unsafe Ogre.Radian* ATan2(Ogre.Radian* a, float fY, float fX) {
        *(float*)a = atan2f(fY, fX);
        return a;
    }
    /// <summary>
    /// With tables, cosine is read from the sine table by the identity cos(x) = sin(x + pi/2).
    /// </summary>
    internal static unsafe float Cos(Ogre.Radian* fValue, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool useTables) {
        float a, b;
        if (!useTables) {
            float c = *(float*)fValue;
            a = cosf(c);
        } else {
            b = *(float*)fValue;
            // Reads HalfPi, so InitHalfPi must have run.
            a = SinTableLookup((float)((double)HalfPi + (double)b));
        }
        return a;
    }
    internal static unsafe Ogre.Matrix3* ConstructMatrix3(Ogre.Matrix3* a) {
        return a;
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, aq.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    /// <summary>
    /// The quaternion is built entirely by FromRotationMatrix, using the matrix at rot.
    /// </summary>
    internal static unsafe Ogre.Quaternion* ConstructQuaternion(Ogre.Quaternion* a, Ogre.Matrix3* rot) {
        FromRotationMatrix(a, rot);
        return a;
    }
    /// <summary>
    /// Builds the adjugate of a in b. The k-th value passed to ConstructMatrix4, with k = 4p + q,
    /// is the minor that omits q from the first three indices and p from the last three. It is
    /// negated when p + q is odd.
    /// </summary>
    internal static unsafe Ogre.Matrix4* Adjoint(Ogre.Matrix4* a, Ogre.Matrix4* b) {
        float c, f, g, h, i, j, k;
        float m = -Minor(a, 0ul, 1ul, 3ul, 0ul, 1ul, 2ul);
        k = -Minor(a, 1ul, 2ul, 3ul, 0ul, 1ul, 2ul);
        j = -Minor(a, 0ul, 1ul, 2ul, 0ul, 1ul, 3ul);
        i = -Minor(a, 0ul, 2ul, 3ul, 0ul, 1ul, 3ul);
        h = -Minor(a, 0ul, 1ul, 3ul, 0ul, 2ul, 3ul);
        g = -Minor(a, 1ul, 2ul, 3ul, 0ul, 2ul, 3ul);
        f = -Minor(a, 0ul, 1ul, 2ul, 1ul, 2ul, 3ul);
        c = -Minor(a, 0ul, 2ul, 3ul, 1ul, 2ul, 3ul);
        // Every minor is evaluated before ConstructMatrix4 runs, so b may be the same matrix as a.
        ConstructMatrix4(b, Minor(a, 1ul, 2ul, 3ul, 1ul, 2ul, 3ul), c, Minor(a, 0ul, 1ul, 3ul, 1ul, 2ul, 3ul), f, g, Minor(a, 0ul, 2ul, 3ul, 0ul, 2ul, 3ul), h, Minor(a, 0ul, 1ul, 2ul, 0ul, 2ul, 3ul), Minor(a, 1ul, 2ul, 3ul, 0ul, 1ul, 3ul), i, Minor(a, 0ul, 1ul, 3ul, 0ul, 1ul, 3ul), j, k, Minor(a, 0ul, 2ul, 3ul, 0ul, 1ul, 2ul), m, Minor(a, 0ul, 1ul, 2ul, 0ul, 1ul, 2ul));
        return b;
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, ad.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    /// <summary>
    /// Stores r + a into b and returns b. The two inputs are read before b is written.
    /// </summary>
    internal static unsafe Ogre.Radian* Add(Ogre.Radian* a, Ogre.Radian* b, Ogre.Radian* r) {
        *(float*)b = (float)((double)(*(float*)r) + (double)(*(float*)a));
        return b;
    }
    /// <summary>
    /// Squares in double, then narrows to float.
    /// </summary>
    internal static float Sqr(float fValue) {
        double a = fValue;
        return (float)(a * a);
    }
    /// <summary>
    /// Stores b times the scalar a into c and returns c.
    /// </summary>
    internal static unsafe Ogre.Radian* Multiply(Ogre.Radian* c, float a, Ogre.Radian* b) {
        float f = *(float*)b;
        *(float*)c = (float)((double)f * (double)a);
        return c;
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, ae.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, at.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, al.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    internal static unsafe void* @new(ulong __unnamed000, void* _Where, ag.__clr_placement_new_t __unnamed002) {
        return _Where;
    }
    internal static double Infinity() {
        return double.PositiveInfinity;
    }
    internal static double abs(double _Xx) {
        return System.Math.Abs(_Xx);
    }
    /// <summary>
    /// Passes a flag and a mask to Setf, then returns the stream base so calls can be chained.
    /// ShowPoint does the same with a single flag.
    /// </summary>
    internal static unsafe std.ios_base* Scientific(std.ios_base* _Iosbase) {
        Setf(_Iosbase, 4096, 12288);
        return _Iosbase;
    }
    internal static unsafe std.ios_base* ShowPoint(std.ios_base* _Iosbase) {
        Setf(_Iosbase, 16);
        return _Iosbase;
    }
    internal static int main() {
        return 1;
    }
    internal static unsafe void Destroy(std.hi* a) {
    }
    internal static unsafe void Destroy(std.hm* a) {
    }
    internal static unsafe void Destroy(std.hm._Bxty* a) {
    }
    /// <summary>
    /// The allocator is taken at the container's own address. The const variant returns the same
    /// pointer.
    /// </summary>
    internal static unsafe std.hs* GetAllocator(std.fc* a) {
        return (std.hs*)a;
    }
    internal static unsafe std.hs* GetAllocatorConst(std.fc* a) {
        return (std.hs*)a;
    }
    internal static unsafe void Construct(std.hm._Bxty* a) {
    }
    internal static unsafe std.hs* ConstructAllocator(std.hs* a, std.hs* _Al) {
        return a;
    }
    internal static unsafe void AssignChar(char* _Left, char* _Right) {
        *(ushort*)_Left = *(ushort*)_Right;
    }
    internal static unsafe std.hs* GetAllocator(std.hi* a) {
        return (std.hs*)a;
    }
    internal static unsafe std.hs* GetAllocatorConst(std.hi* a) {
        return (std.hs*)a;
    }
    internal static unsafe void VerifyCompatible(std.fc* a, std.fc* _Right) {
    }
    internal static unsafe void Tidy(std.hm* a) {
    }
    /// <summary>
    /// Takes the sign of the 2D cross product of (p2 - p1) and (p - p1). It returns 1 or -1 for the
    /// two sides of the line and 0 when p is on it.
    /// </summary>
    internal static unsafe int Orientation(float* x1, float* y1, float* x2, float* y2, float* px, float* py) {
        float a, b;
        float c = *y1;
        b = *x1;
        // Example: p1 (0,0), p2 (1,0) and p (0,1) give 1*1 - 0*0 = 1, so the result is 1.
        a = (float)(((double)(*x2) - (double)b) * ((double)(*py) - (double)c) - ((double)(*y2) - (double)c) * ((double)(*px) - (double)b));
        if (a > 0f) {
            return 1;
        }
        if (a < 0f) {
            return -1;
        }
        return 0;
    }
    /// <summary>
    /// Takes the sign of the 3x3 determinant whose rows are the three points minus p. The result is
    /// 0 when all four points are coplanar.
    /// </summary>
    internal static unsafe int Orientation(float* x1, float* y1, float* z1, float* x2, float* y2, float* z2, float* x3, float* y3, float* z3, float* px, float* py, float* pz) {
        float a, b;
        float c = *py;
        float f, g, h, i, j, k;
        float m = (float)((double)(*y1) - (double)c);
        k = (float)((double)(*y2) - (double)c);
        j = (float)((double)(*y3) - (double)c);
        b = *pz;
        i = (float)((double)(*z1) - (double)b);
        h = (float)((double)(*z2) - (double)b);
        g = (float)((double)(*z3) - (double)b);
        a = *px;
        // The three products are the cofactor expansion along the x column. Example: the unit axis
        // points with p at the origin give the identity determinant 1, so the result is 1.
        f = (float)(((double)i * (double)j - (double)g * (double)m) * (float)((double)(*x2) - (double)a) + ((double)g * (double)k - (double)h * (double)j) * (float)((double)(*x1) - (double)a) + ((double)h * (double)m - (double)i * (double)k) * (float)((double)(*x3) - (double)a));
        if (f < 0f) {
            return -1;
        }
        if (f > 0f) {
            return 1;
        }
        return 0;
    }
    /// <summary>
    /// True only when one point is strictly on each side of the line through p1 and p2. A point on
    /// the line gives 0, and then the result is false.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool DifferentSide(float* x1, float* y1, float* x2, float* y2, float* p1x, float* p1y, float* p2x, float* p2y) {
        int a, b;
        float c;
        float f = *x1;
        float g, h;
        double i;
        double j = (double)(*x2) - (double)f;
        c = *y1;
        i = (double)(*y2) - (double)c;
        h = (float)(((double)(*p1y) - (double)c) * j - ((double)(*p1x) - (double)f) * i);
        if (h > 0f) {
            b = 1;
        } else if (h < 0f) {
            b = -1;
        } else {
            b = 0;
        }
        g = (float)(((double)(*p2y) - (double)c) * j - ((double)(*p2x) - (double)f) * i);
        if (g > 0f) {
            a = 1;
        } else if (g < 0f) {
            a = -1;
        } else {
            a = 0;
        }
        // The product is -1 only for the pair (1, -1) in either order. Example: a line along the x
        // axis with points (0,1) and (0,-1) gives true.
        return a * b == -1;
    }
    /// <summary>
    /// The same cross product as Orientation, returned as a value instead of a sign.
    /// </summary>
    internal static unsafe float OrientationValue(float* x1, float* y1, float* x2, float* y2, float* px, float* py) {
        float a;
        float b = *y1;
        a = *x1;
        return (float)(((double)(*x2) - (double)a) * ((double)(*py) - (double)b) - ((double)(*y2) - (double)b) * ((double)(*px) - (double)a));
    }
    /// <summary>
    /// The same determinant as the 3D Orientation, returned without reducing it to a sign.
    /// </summary>
    internal static unsafe float OrientationValue(float* x1, float* y1, float* z1, float* x2, float* y2, float* z2, float* x3, float* y3, float* z3, float* px, float* py, float* pz) {
        float a, b;
        float c = *py;
        float f, g, h, i, j;
        float k = (float)((double)(*y1) - (double)c);
        j = (float)((double)(*y2) - (double)c);
        i = (float)((double)(*y3) - (double)c);
        b = *pz;
        h = (float)((double)(*z1) - (double)b);
        g = (float)((double)(*z2) - (double)b);
        f = (float)((double)(*z3) - (double)b);
        a = *px;
        return (float)(((double)h * (double)i - (double)f * (double)k) * (float)((double)(*x2) - (double)a) + ((double)f * (double)j - (double)g * (double)i) * (float)((double)(*x1) - (double)a) + ((double)g * (double)k - (double)h * (double)j) * (float)((double)(*x3) - (double)a));
    }
    /// <summary>
    /// Collinear when the cross product of (p3 - p1) and (p2 - p1) lies within [-epsilon, epsilon],
    /// inclusive. Example: (0,0), (1,1), (2,2) give 2*1 - 1*2 = 0, so true.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool RobustCollinear(float* x1, float* y1, float* x2, float* y2, float* x3, float* y3, float* epsilon) {
        int a;
        float b, c, f;
        float g = *y1;
        f = *x1;
        // Each product is rounded to float before the subtraction.
        c = (float)((double)(float)(((double)(*y3) - (double)g) * ((double)(*x2) - (double)f)) - (double)(float)(((double)(*y2) - (double)g) * ((double)(*x3) - (double)f)));
        b = *epsilon;
        if ((double)(-b) <= (double)c && (double)c <= (double)b) {
            a = 1;
        } else {
            a = 0;
        }
        return (byte)a != 0;
    }
    /// <summary>
    /// Tests whether segment p1-p2 meets segment p3-p4, endpoints included. Bounding boxes are
    /// compared first on x, then on y, and only overlapping boxes reach the parametric test.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool Intersect(float* x1, float* y1, float* x2, float* y2, float* x3, float* y3, float* x4, float* y4) {
        float a, b, c, f, g, h, i, j, k, m, n, o, p, r, s, t, u, v;
        float w = *x2;
        i = *x1;
        v = (float)((double)w - (double)i);
        h = *x3;
        u = *x4;
        t = (float)((double)h - (double)u);
        // s and r become the minimum and maximum x of the first segment. The sign of t then picks
        // which of x3 and x4 is the minimum of the second.
        if (v < 0f) {
            s = w;
            r = i;
        } else {
            r = w;
            s = i;
        }
        if (t > 0f) {
            if ((double)r < (double)u || (double)h < (double)s) {
                return false;
            }
        } else if ((double)r < (double)h || (double)u < (double)s) {
            return false;
        }
        p = *y2;
        g = *y1;
        o = (float)((double)p - (double)g);
        f = *y3;
        n = *y4;
        m = (float)((double)f - (double)n);
        if (o < 0f) {
            k = p;
            j = g;
        } else {
            j = p;
            k = g;
        }
        if (m > 0f) {
            if ((double)j < (double)n || (double)f < (double)k) {
                return false;
            }
        } else if ((double)j < (double)f || (double)n < (double)k) {
            return false;
        }
        // y and x hold p1 - p3. c and b are the numerators of the two segment parameters, and a is
        // their shared denominator.
        float x;
        float y = (float)((double)i - (double)h);
        x = (float)((double)g - (double)f);
        c = (float)((double)y * (double)m - (double)x * (double)t);
        a = (float)((double)o * (double)t - (double)m * (double)v);
        // A parameter lies in [0, 1] exactly when its numerator has the sign of a and does not
        // exceed it in magnitude. When a is 0 (parallel lines), only c = 0 and b = 0 pass.
        if (a > 0f) {
            if (c < 0f || (double)c > (double)a) {
                return false;
            }
        } else if (c > 0f || (double)c < (double)a) {
            return false;
        }
        // Example: (0,0)-(2,2) against (0,2)-(2,0) gives a = -8, c = -4 and b = -4. Both ratios
        // are 0.5, so the result is true.
        b = (float)((double)x * (double)v - (double)y * (double)o);
        if (a > 0f) {
            if (b < 0f || (double)b > (double)a) {
                return false;
            }
        } else if (b > 0f || (double)b < (double)a) {
            return false;
        }
        return true;
    }
    /// <summary>
    /// Each segment-and-Bezier overload delegates to IntersectSegmentBezier, passing steps by
    /// pointer unchanged.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool Intersect(wykobi.ug* segment, wykobi.apu* bezier, ulong* steps) {
        return IntersectSegmentBezier(segment, bezier, steps);
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool Intersect(wykobi.ug* segment, wykobi.apv* bezier, ulong* steps) {
        return IntersectSegmentBezier(segment, bezier, steps);
    }
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool Intersect(wykobi.app* segment, wykobi.apy* bezier, ulong* steps) {
        return IntersectSegmentBezier(segment, bezier, steps);
    }
}
