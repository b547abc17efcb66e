/*
 * Pointer-level helpers for native containers of wall, piket and string data, plus some math,
 * parsing and format wrappers. Most methods are pass-throughs or casts that return the same
 * address under another pointer type. An iterator here is a single raw element address kept in its
 * first eight bytes: Begin and ConstructIterator store it, Increment adds the element size,
 * Dereference reads it back, and AreEqual or NotEquals compare it. Allocate turns an element count
 * into bytes. It rejects counts past MaxSize, gives null for zero bytes, sends 4096 bytes or more
 * to lxy and smaller requests to @new. Element access adds position times element size to the
 * container's first word.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

internal unsafe partial class Module1
{
    internal static CM.WallProj* pww(CM.WallProj* _Ptr)
    {
        // Returns its argument unchanged. Like the other one-line pass-throughs here, it neither
        // reads nor checks the pointer, so a null argument comes back as null.
        return _Ptr;
    }

    internal static void pwx(std.ms* __unnamed000, CM.WallProj* _Ptr)
    {
    }

    internal static CM.WallProj* pwz(CM.WallProj* _Arg)
    {
        return _Arg;
    }

    internal static std.ms* pxc(std.ms* _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj* Exchange(CM.WallProj** _Val, void** _New_val)
    {
        // Keeps the old pointer so it can be returned. The slot at _Val then receives the pointer
        // stored at _New_val, which is left as it was, so after the call both slots hold the same
        // address.
        CM.WallProj* num = *_Val;
        *_Val = (CM.WallProj*)*_New_val;
        return num;
    }

    internal static std.wb* pxg(std.wb* _Arg)
    {
        return _Arg;
    }

    [SpecialName]
    internal static std.yf* pxi(std.yf* a, std.yf* A_0)
    {
        return a;
    }

    [SpecialName]
    internal static std.ms* pxk(std.ms* a, std.ms* A_0)
    {
        return a;
    }

    internal static void pxl(std.agx* a)
    {
    }

    internal static CM.PiketWall* pxn(std.ub* a)
    {
        // Reads the iterator's first eight bytes as the element address; no other part of the
        // iterator is read.
        return (CM.PiketWall*)(*(long*)a);
    }

    internal static std.yf* pxi(std.yf* a)
    {
        return a;
    }

    internal static CM.WallProj* pxp(std.agu* a)
    {
        return (CM.WallProj*)(*(long*)a);
    }

    /// <summary>
    /// Builds the iterator in b by writing the raw address into its first word, and returns b so
    /// the call can be chained.
    /// </summary>
    internal static std.agu* pxr(std.mp* a, std.agu* b, CM.WallProj* _Ptr)
    {
        *(long*)b = (long)_Ptr;
        return b;
    }

    internal static std.ms* pxk(std.ms* a)
    {
        return a;
    }

    internal static float Abs(float* value)
    {
        // Reads the float through the pointer. Math.Abs on a float keeps NaN as NaN and turns -0.0
        // into 0.0.
        float num = *value;
        return (float)Math.Abs(num);
    }

    internal static void pxu(std.agu* _First, std.agu* _Last)
    {
    }

    internal static void pxw(std.ub* _First, std.ub* _Last)
    {
    }

    /// <summary>
    /// Writes the plain pointer back into the iterator's address word, the reverse of the reads in
    /// pxn.
    /// </summary>
    internal static void pxx(std.ub* _It, CM.PiketWall** _UIt)
    {
        *(long*)_It = (long)(*_UIt);
    }

    internal static std.un* pya(std.un* _Arg)
    {
        return _Arg;
    }

    internal static std.yf* pyd(std.yf* _Arg)
    {
        return _Arg;
    }

    internal static std.un** pye(std.un** _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj* pyf(CM.WallProj* _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj* pyi(CM.WallProj* _Val)
    {
        return _Val;
    }

    internal static CM.WallProj* pym(CM.WallProj* _Arg)
    {
        return _Arg;
    }

    internal static std.ms* pyp(std.ms* _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj** pyq(CM.WallProj** _Arg)
    {
        return _Arg;
    }

    internal static std.wc* pyr(std.wc* _Arg)
    {
        return _Arg;
    }

    internal static std._One_then_variadic_args_t* pys(std._One_then_variadic_args_t* _Arg)
    {
        return _Arg;
    }

    internal static std.wb* pyt(std.wb* _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj* pyu(CM.WallProj* _Ptr)
    {
        return _Ptr;
    }

    [SpecialName]
    internal static std.wb* oos(std.wb* a, std.wb* A_0)
    {
        return a;
    }

    internal static void pyx(std.um* a, std.un* A_0, std.un* A_1)
    {
    }

    /// <summary>
    /// This must equal the limit checked in the std.un and CM.WallProj Allocate, or a size accepted here could fail there.
    /// </summary>
    internal static ulong MaxSize(std.um* a)
    {
        // Any count up to this value, multiplied by 16, still fits in 64 bits. One more element
        // would make the byte total exactly 2^64, which wraps to 0.
        return 1152921504606846975UL;
    }

    internal static ulong MaxSize(std.mp* a)
    {
        return 1152921504606846975UL;
    }

    internal static std.yf* uoe(std.um* a)
    {
        // Reinterprets the same address as the other type; no data is converted or copied.
        return (std.yf*)a;
    }

    internal static ulong MaxSize(std.yf* _0)
    {
        return 1152921504606846975UL;
    }

    internal static std.ms* upw(std.mp* a)
    {
        return (std.ms*)a;
    }

    internal static ulong MaxSize(std.ms* _0)
    {
        return 1152921504606846975UL;
    }

    internal static std.yf* upf(std.zi* a)
    {
        return (std.yf*)a;
    }

    internal static std.ms* upx(std.mv* a)
    {
        return (std.ms*)a;
    }

    internal static CM.PiketWall** pzp(CM.PiketWall** _Arg)
    {
        return _Arg;
    }

    internal static std.un* Allocate(std.yf* _Al, ulong* _Count)
    {
        // Reads the count through the pointer and hands it to the by-value overload, which holds
        // all of the checks.
        return Allocate(_Al, *_Count);
    }

    internal static std.un* pzt(std.un* _Ptr)
    {
        return _Ptr;
    }

    internal static std.un* pzw(std.un** _It)
    {
        // Reads the pointer-sized word at _It as the element address.
        return (std.un*)(*(long*)_It);
    }

    internal static CM.WallProj* Allocate(std.ms* _Al, ulong* _Count)
    {
        return Allocate(_Al, *_Count);
    }

    internal static CM.WallProj* qaa(CM.WallProj** _It)
    {
        return (CM.WallProj*)(*(long*)_It);
    }

    internal static void qad(std.ahb* a)
    {
    }

    internal static void qag(std.ahc* a)
    {
    }

    internal static std.un* Allocate(std.yf* a, ulong _Count)
    {
        // The limit is checked before the multiplication, so counts past it go to lfd before the
        // byte size is computed.
        if (_Count > 1152921504606846975UL)
        {
            lfd();
        }

        // 16 bytes per element. For example, 3 elements give 48 bytes and take the @new branch,
        // while 256 elements give exactly 4096 and take lxy.
        ulong num = _Count * 16;
        void* ptr;
        // A zero count yields null with no allocation, so callers must accept null for an empty
        // request.
        if (num == 0)
        {
            ptr = null;
        }
        else if (num >= 4096)
        {
            // Requests of 4096 bytes or more use lxy, and smaller ones use @new.
            ptr = lxy(num);
        }
        else
        {
            ptr = @new(num);
        }

        return (std.un*)ptr;
    }

    /// <summary>
    /// Same scheme as the std.un Allocate, for WallProj at 16 bytes each. Memory from here must be released by the
    /// routine that matches its size band.
    /// </summary>
    internal static CM.WallProj* Allocate(std.ms* a, ulong _Count)
    {
        if (_Count > 1152921504606846975UL)
        {
            lfd();
        }

        // Element i of this block starts at byte i*16, which is the same stride umn uses to reach
        // entries.
        ulong num = _Count * 16;
        void* ptr;
        if (num == 0)
        {
            ptr = null;
        }
        else if (num >= 4096)
        {
            ptr = lxy(num);
        }
        else
        {
            ptr = @new(num);
        }

        return (CM.WallProj*)ptr;
    }

    /// <summary>
    /// Copies the int at a into the slot at _Ptr; the first argument is not read.
    /// </summary>
    internal static void qar(std.wb* __unnamed000, int* _Ptr, int* a)
    {
        *_Ptr = *a;
    }

    internal static std.un* qas(std.un* _Val)
    {
        return _Val;
    }

    internal static std.un* qau(std.un** _Val)
    {
        return (std.un*)(*(long*)_Val);
    }

    internal static CM.WallProj* qax(CM.WallProj** _Val)
    {
        return (CM.WallProj*)(*(long*)_Val);
    }

    internal static CM.WallProj** qbc(CM.WallProj** _Arg)
    {
        return _Arg;
    }

    internal static std.un** qbd(std.un** _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj** qbf(CM.WallProj** _Arg)
    {
        return _Arg;
    }

    internal static void* @new(ulong __unnamed000, void* _Where, av.__clr_placement_new_t __unnamed002)
    {
        // Placement form: no memory is obtained and the size is ignored, so the caller supplies
        // storage at _Where and gets that address back.
        return _Where;
    }

    internal static void* @new(ulong __unnamed000, void* _Where, bd.__clr_placement_new_t __unnamed002)
    {
        return _Where;
    }

    internal static float ceil(float _Xx)
    {
        // Forwards to the single-precision C routine, so the value is never widened to double.
        return ceilf(_Xx);
    }

    internal static float pow(float _Xx, float _Yx)
    {
        return powf(_Xx, _Yx);
    }

    internal static Ogre.Radian* Divide(Ogre.Radian* a, Ogre.Radian* b, float f)
    {
        *(float*)b = *(float*)a / f;
        return b;
    }

    internal static float Sin(Ogre.Radian* fValue, [MarshalAs(UnmanagedType.U1)] bool useTables)
    {
        float result;
        // The useTables flag picks rte over sinf. In both cases the angle is the float stored at
        // the start of the Radian.
        if (!useTables)
        {
            float num = *(float*)fValue;
            result = sinf(num);
        }
        else
        {
            float num2 = *(float*)fValue;
            result = rte(num2);
        }

        return result;
    }

    internal static void* qbt(std.fq* a, uint A_0)
    {
        // ljk always runs first. Bit 0 of A_0 then decides whether the 24-byte block at a is also
        // released, and all other bits are ignored. The same pointer is returned either way.
        ljk(a);
        if ((A_0 & 1) != 0)
        {
            delete((void*)a, 24UL);
        }

        return a;
    }

    internal static void qbz(CM.Piket* a)
    {
        // Runs qca, qcd and qcb on the same Piket in this fixed order.
        qca(a);
        qcd(a);
        qcb(a);
    }

    internal static CM.Piket.LeftRight* qci(CM.Piket.LeftRight* a)
    {
        return a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsNotDeleted(CM.Piket* a)
    {
        // True exactly when qco reports that the PIKET_DELETE mark is absent.
        return !qco(a, CM.PiketMark.PIKET_DELETE);
    }

    internal static CM.PiketCache.Walls2dCache* Dereference(std.ahi* a)
    {
        // The iterator's first word is taken as the address of the current cache entry.
        return (CM.PiketCache.Walls2dCache*)(*(long*)a);
    }

    /// <summary>
    /// True when the stored addresses of the iterators differ.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool NotEquals(std.ahj* a, std.ahj* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static CM.PiketCache.Walls2dCache* Dereference(std.ahj* a)
    {
        return (CM.PiketCache.Walls2dCache*)(*(long*)a);
    }

    internal static std.fb* qdp(std.ahh* a)
    {
        return (std.fb*)(*(long*)a);
    }

    internal static std.ahd* Begin(std.ahh* a, std.ahd* b)
    {
        *(long*)b = *(long*)a;
        // Copies the container's first word into the iterator b and returns b.
        return b;
    }

    internal static void qdu(std.ahh* a, std.fb* _Val)
    {
        qfp(a, _Val);
    }

    internal static void qdv(std.ahh* a)
    {
        qex(a);
    }

    internal static CM.PiketWall* umk(std.gb* a, ulong _Pos)
    {
        // Element address is the base plus _Pos*16, with no range check, so _Pos must be below the
        // element count. For example, _Pos 3 gives base+48.
        return (CM.PiketWall*)((long)(_Pos * 16) + *(long*)a);
    }

    internal static void uml(std.gb* a, CM.PiketWall* _Val)
    {
        qfw(a, _Val);
    }

    internal static CM.PiketInfo* qdy(std.gc* a)
    {
        return (CM.PiketInfo*)(*(long*)a);
    }

    internal static CM.PiketInfo* ElementAt(std.gc* a, ulong _Pos)
    {
        // PiketInfo entries are 96 bytes apart, so _Pos 2 gives base+192. uqd below uses the same
        // arithmetic.
        return (CM.PiketInfo*)((long)(_Pos * 96) + *(long*)a);
    }

    internal static CM.PiketInfo* uqd(std.gc* a, ulong _Pos)
    {
        return (CM.PiketInfo*)((long)(_Pos * 96) + *(long*)a);
    }

    internal static void qed(std.gd* a, CM.Wall* _Val)
    {
        qfx(a, _Val);
    }

    internal static CM.Piket** qef(std.ge* a)
    {
        // Reads the container's first word as a pointer to an array of Piket pointers.
        return (CM.Piket**)(*(long*)a);
    }

    internal static CM.Piket** uqf(std.ge* a)
    {
        return (CM.Piket**)(*(long*)a);
    }

    internal static CM.LineBesier3* ElementAt(std.fq* a, ulong _Pos)
    {
        // LineBesier3 entries are 48 bytes apart. For example, _Pos 1 gives base+48, and again
        // nothing checks the range.
        return (CM.LineBesier3*)((long)(_Pos * 48) + *(long*)a);
    }

    internal static void qej(std.fq* a, CM.LineBesier3* _Val)
    {
        qfz(a, _Val);
    }

    internal static void qek(std.fq* a)
    {
        ljk(a);
    }

    internal static std.ahj* Begin(std.gf* a, std.ahj* b)
    {
        *(long*)b = *(long*)a;
        // Same copy of the container's first word as the other Begin overloads; the result can be
        // compared with AreEqual or NotEquals.
        return b;
    }

    internal static std.ahi* Begin(std.gf* a, std.ahi* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static void qeo(std.gf* a, CM.PiketCache.Walls2dCache* _Val)
    {
        qgd(a, _Val);
    }

    /// <summary>
    /// WallProj entries are 16 bytes apart, matching the size used in the CM.WallProj Allocate.
    /// </summary>
    internal static CM.WallProj* umn(std.mp* a, ulong _Pos)
    {
        return (CM.WallProj*)((long)(_Pos * 16) + *(long*)a);
    }

    internal static std.ahd* ConstructIterator(std.ahd* a, std.fb* A_0, std._Container_base0* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static std.ahi* ConstructIterator(std.ahi* a, CM.PiketCache.Walls2dCache* A_0, std._Container_base0* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool AreEqual(std.ahj* a, std.ahj* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    /// <summary>
    /// Steps forward one Walls2dCache entry. The 40-byte stride must match the entry size used in
    /// the Walls2dCache Allocate.
    /// </summary>
    internal static std.ahj* Increment(std.ahj* a)
    {
        *(long*)a += 40L;
        return a;
    }

    internal static std.ahj* ConstructIterator(std.ahj* a, CM.PiketCache.Walls2dCache* _Parg, std._Container_base0* _Pvector)
    {
        *(long*)a = (long)_Parg;
        return a;
    }

    internal static std.ahe* ConstructIterator(std.ahe* a, std.fb* _Parg, std._Container_base0* _Pvector)
    {
        *(long*)a = (long)_Parg;
        return a;
    }

    internal static std.ahk* qev(std.ahh* a)
    {
        // Treats the same address as the other type; no conversion takes place.
        return (std.ahk*)a;
    }

    internal static std.ahk* uqg(std.ahh* a)
    {
        return (std.ahk*)a;
    }

    internal static void qew(std.ahh* a, std.fb* A_0, std.fb* A_1)
    {
    }

    internal static std.ahk* qey(std.ahk* a, std.ahk* _Al)
    {
        // Returns a as it is; _Al is not read.
        return a;
    }

    internal static std.ms* qfa(std.ms* a, std.ms* _Al)
    {
        return a;
    }

    [SpecialName]
    internal static std.ahk* qfb(std.ahk* a, std.ahk* A_0)
    {
        return a;
    }

    internal static void qfc(std.ahj* a, std.ahj* _Right)
    {
    }

    internal static std.ahk* qfd(std.ahm* a)
    {
        return (std.ahk*)a;
    }

    internal static std.ahk* uqh(std.ahm* a)
    {
        return (std.ahk*)a;
    }

    internal static void qfj(std.ta* a, CM.WallProj* b, Ogre.Vector2* c)
    {
        // Hands all three pointers on to qhh unchanged.
        qhh(a, b, c);
    }

    internal static CM.ExtWallProj* Exchange(CM.ExtWallProj** _Val, void** _New_val)
    {
        // Same exchange rule as the WallProj overload: _Val takes the pointer from _New_val and
        // the old one is returned.
        CM.ExtWallProj* num = *_Val;
        *_Val = (CM.ExtWallProj*)*_New_val;
        return num;
    }

    internal static std.ahn* qfm(std.ahn* _Val)
    {
        return _Val;
    }

    internal static std.ahk* qfq(std.ahk* _Arg)
    {
        return _Arg;
    }

    internal static std.fb* Exchange(std.fb** _Val, void** _New_val)
    {
        std.fb* num = *_Val;
        *_Val = (std.fb*)*_New_val;
        return num;
    }

    internal static CM.LineBesier3* qfy(CM.LineBesier3* _Arg)
    {
        return _Arg;
    }

    internal static std.ki* qgb(std.ki* _Val)
    {
        return _Val;
    }

    internal static std.ki* qgc(std.ki* _Val)
    {
        return _Val;
    }

    internal static std.mp* qge(std.mp* _Val)
    {
        return _Val;
    }

    internal static void qgf(std.ms* _Left, std.ms* _Right)
    {
    }

    [SpecialName]
    internal static std.wh* non(std.wh* a, std.wh* A_0)
    {
        return a;
    }

    internal static void qgj(std.aho* a)
    {
        // Reads the first eight bytes as an unsigned value. own is called only when that value is
        // nonzero, so a zeroed object leads to no call.
        ulong num = *(ulong*)a;
        if (num != 0UL)
        {
            own(num);
        }
    }

    internal static void qgk(std.ahp* a)
    {
        // Same guard as qgj, but a nonzero value goes to qex instead.
        ulong num = *(ulong*)a;
        if (num != 0UL)
        {
            qex(num);
        }
    }

    /// <summary>
    /// Steps forward one 32-byte element, the same size that the std.fb Allocate allocates.
    /// </summary>
    internal static std.ahd* Increment(std.ahd* a)
    {
        *(long*)a += 32L;
        // Moving by 32 bytes points the iterator at the next element. Dereference then reads the
        // new address.
        return a;
    }

    internal static std.fb* Dereference(std.ahd* a)
    {
        return (std.fb*)(*(long*)a);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool NotEquals(std.ahe* a, std.ahe* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static void qgp(std.ahh* a, ulong _Newcapacity)
    {
        // The capacity is checked against MaxSize for this container type before qgw runs. Larger
        // requests go to qgv first.
        if (_Newcapacity > MaxSize(a))
        {
            qgv();
        }

        qgw(a, _Newcapacity);
    }

    internal static std.ahk* qfb(std.ahk* a)
    {
        return a;
    }

    internal static std.hp* lkh(std.hp* a)
    {
        return a;
    }

    /// <summary>
    /// Same check as qgp, against the 16-byte element limit from the std.mp MaxSize.
    /// </summary>
    internal static void qgq(std.mp* a, ulong _Newcapacity)
    {
        if (_Newcapacity > MaxSize(a))
        {
            // On failure this path calls pzc, a different routine from qgp's qgv.
            pzc();
        }

        qgy(a, _Newcapacity);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool AreEqual(std.ahe* a, std.ahe* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    /// <summary>
    /// Same 32-byte stride as Increment, for the other iterator kind.
    /// </summary>
    internal static std.ahe* Increment(std.ahe* a)
    {
        *(long*)a += 32L;
        return a;
    }

    internal static std.fb* Dereference(std.ahe* a)
    {
        return (std.fb*)(*(long*)a);
    }

    /// <summary>
    /// Matches the 32-byte element limit in the std.fb Allocate.
    /// </summary>
    internal static ulong MaxSize(std.ahh* a)
    {
        // Any count up to this value, times 32, fits in 64 bits. One more element,
        // 576460752303423488 * 32, would wrap to 0.
        return 576460752303423487UL;
    }

    internal static void qgz(std.ahe* a, std.ahe* _Right)
    {
    }

    internal static ulong MaxSize(std.ahk* _0)
    {
        return 576460752303423487UL;
    }

    internal static std.fb* qhc(std.ahd* _It)
    {
        return (std.fb*)(*(long*)_It);
    }

    internal static std.fb* qhf(std.ahd* _It)
    {
        return (std.fb*)(*(long*)_It);
    }

    internal static Ogre.Vector2* qhg(Ogre.Vector2* _Arg)
    {
        return _Arg;
    }

    internal static std.wh* qhi(std.wh* _Arg)
    {
        return _Arg;
    }

    internal static CM.ExtWallProj** qhj(CM.ExtWallProj** _Arg)
    {
        return _Arg;
    }

    internal static std.fb* qhk(std.fb* _Ptr)
    {
        return _Ptr;
    }

    internal static std.fb* qhm(std.fb* _Arg)
    {
        return _Arg;
    }

    internal static std.ahk* qhp(std.ahk* _Arg)
    {
        return _Arg;
    }

    internal static std.fb** qhq(std.fb** _Arg)
    {
        return _Arg;
    }

    internal static std.fb** qhr(std.fb** _Arg)
    {
        return _Arg;
    }

    internal static std.fb* qht(std.fb** _It)
    {
        return (std.fb*)(*(long*)_It);
    }

    internal static CM.PiketWall* qhu(CM.PiketWall* _Arg)
    {
        return _Arg;
    }

    internal static CM.LineBesier3* qhz(CM.LineBesier3* _Arg)
    {
        return _Arg;
    }

    internal static CM.PiketCache.Walls2dCache* qic(CM.PiketCache.Walls2dCache* _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj* qig(CM.WallProj** _It)
    {
        return (CM.WallProj*)(*(long*)_It);
    }

    internal static CM.WallProj** qii(CM.WallProj** _Arg)
    {
        return _Arg;
    }

    internal static std.fb* Allocate(std.ahk* _Al, ulong* _Count)
    {
        // Dereferences the count and forwards it to the by-value Allocate below.
        return Allocate(_Al, *_Count);
    }

    internal static std.fb* qis(std.ahd* a)
    {
        return (std.fb*)(*(long*)a);
    }

    internal static std.fb* Allocate(std.ahk* a, ulong _Count)
    {
        // The same limit as MaxSize for this allocator type is checked before the byte size is
        // computed.
        if (_Count > 576460752303423487UL)
        {
            lfd();
        }

        // 32 bytes per element. For example, 127 elements make 4064 bytes and go to @new, while
        // 128 make exactly 4096 and go to lxy.
        ulong num = _Count * 32;
        void* ptr;
        if (num == 0)
        {
            ptr = null;
        }
        else if (num >= 4096)
        {
            ptr = lxy(num);
        }
        else
        {
            ptr = @new(num);
        }

        return (std.fb*)ptr;
    }

    internal static void qiw(std.fq* a, CM.LineBesier3* _0, CM.LineBesier3* _1)
    {
    }

    internal static void qiz(std.gf* a, CM.PiketCache.Walls2dCache* _0, CM.PiketCache.Walls2dCache* _1)
    {
    }

    /// <summary>
    /// Matches the 40-byte entry limit in the Walls2dCache Allocate.
    /// </summary>
    internal static ulong MaxSize(std.gf* a)
    {
        // 461168601842738790 * 40 is 18446744073709551600, which is 15 short of the largest ulong,
        // so any count up to this limit keeps the byte product in range.
        return 461168601842738790UL;
    }

    internal static std.ih* uox(std.gf* a)
    {
        return (std.ih*)a;
    }

    internal static ulong MaxSize(std.ih* _0)
    {
        return 461168601842738790UL;
    }

    internal static std.ih* upm(std.it* a)
    {
        return (std.ih*)a;
    }

    internal static void qji(std.ahd* _First, std.ahd* _Last)
    {
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool qjk(std.ahg* a, std.fb* _Left, std.fb* _Right)
    {
        // Compares through qkv, with _Right passed reinterpreted as an sbyte pointer.
        return qkv(_Left, (sbyte*)_Right);
    }

    internal static void qjl(std.ahd* _It, std.fb** _UIt)
    {
        *(long*)_It = (long)(*_UIt);
    }

    internal static void qjm(std.ahd* _It, std.fb** _UIt)
    {
        *(long*)_It = (long)(*_UIt);
    }

    internal static void qjp(std.ahk* __unnamed000, std.fb* _Ptr, std.fb* a)
    {
        // Forwards to liu; qli has the same form, while qmk uses uld instead.
        liu(_Ptr, a);
    }

    internal static std.fb* qjr(std.fb** _It)
    {
        return (std.fb*)(*(long*)_It);
    }

    internal static std.fb** qjs(std.fb** _Arg)
    {
        return _Arg;
    }

    internal static CM.LineBesier3* qka(CM.LineBesier3** _It)
    {
        return (CM.LineBesier3*)(*(long*)_It);
    }

    internal static CM.PiketCache.Walls2dCache* Allocate(std.ih* _Al, ulong* _Count)
    {
        return Allocate(_Al, *_Count);
    }

    internal static CM.PiketCache.Walls2dCache* qke(CM.PiketCache.Walls2dCache** _It)
    {
        // Dereferences directly, which gives the same result as the eight-byte reads used by the
        // other iterator readers.
        return *_It;
    }

    internal static std.fb* qkh(std.fb* _Ptr)
    {
        return _Ptr;
    }

    internal static void qkm(std.ta* a, CM.ExtWallProj* _0, CM.ExtWallProj* _1)
    {
    }

    /// <summary>
    /// Matches the 24-byte entry limit in the CM.ExtWallProj Allocate.
    /// </summary>
    internal static ulong MaxSize(std.ta* a)
    {
        // 768614336404564650 * 24 is also 18446744073709551600, so counts up to here keep the
        // 24-byte product inside 64 bits.
        return 768614336404564650UL;
    }

    internal static void SeekTo(std.ahe* a, std.fb* _It)
    {
        *(long*)a = (long)_It;
    }

    internal static CM.PiketCache.Walls2dCache* Allocate(std.ih* a, ulong _Count)
    {
        if (_Count > 461168601842738790UL)
        {
            lfd();
        }

        // 40 bytes per entry. For example, 102 entries make 4080 bytes and use @new, while 103
        // make 4120 and use lxy.
        ulong num = _Count * 40;
        void* ptr;
        if (num == 0)
        {
            ptr = null;
        }
        else if (num >= 4096)
        {
            ptr = lxy(num);
        }
        else
        {
            ptr = @new(num);
        }

        return (CM.PiketCache.Walls2dCache*)ptr;
    }

    internal static std.wh* umu(std.ta* a)
    {
        // Same address as another pointer type, with nothing copied.
        return (std.wh*)a;
    }

    internal static ulong MaxSize(std.wh* _0)
    {
        return 768614336404564650UL;
    }

    internal static std.wh* uns(std.xs* a)
    {
        return (std.wh*)a;
    }

    internal static std.fb** qla(std.fb** _Arg)
    {
        return _Arg;
    }

    internal static CM.ExtWallProj* qlb(CM.ExtWallProj* _Ptr)
    {
        return _Ptr;
    }

    internal static CM.ExtWallProj* Allocate(std.wh* _Al, ulong* _Count)
    {
        return Allocate(_Al, *_Count);
    }

    internal static CM.ExtWallProj* qlf(CM.ExtWallProj** _It)
    {
        return (CM.ExtWallProj*)(*(long*)_It);
    }

    internal static std.fb* qlh(std.fb* _Arg)
    {
        return _Arg;
    }

    internal static void qli(std.ahk* __unnamed000, std.fb* _Ptr, std.fb* a)
    {
        liu(_Ptr, a);
    }

    internal static CM.Wall* qlj(CM.Wall* _Val)
    {
        return _Val;
    }

    internal static CM.LineBesier3* qlk(CM.LineBesier3* _Val)
    {
        return _Val;
    }

    internal static CM.PiketCache.Walls2dCache* qlm(CM.PiketCache.Walls2dCache* _Arg)
    {
        return _Arg;
    }

    internal static CM.WallProj* qlo(CM.WallProj* _Arg)
    {
        return _Arg;
    }

    internal static std.fb* qlq(std.fb* _Ptr)
    {
        return _Ptr;
    }

    internal static void qls(std.ahu* a)
    {
    }

    internal static CM.ExtWallProj* Allocate(std.wh* a, ulong _Count)
    {
        if (_Count > 768614336404564650UL)
        {
            lfd();
        }

        // 24 bytes per entry. For example, 170 entries make 4080 bytes and use @new, while 171
        // make 4104 and use lxy.
        ulong num = _Count * 24;
        void* ptr;
        if (num == 0)
        {
            ptr = null;
        }
        else if (num >= 4096)
        {
            ptr = lxy(num);
        }
        else
        {
            ptr = @new(num);
        }

        return (CM.ExtWallProj*)ptr;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool qlw(std.ahf* a, std.fb* _Left, std.fb* _Right)
    {
        // Uses qms as the ordering test, with _Right passed reinterpreted as an sbyte pointer.
        // Med3 relies on the same test.
        return qms(_Left, (sbyte*)_Right);
    }

    internal static void Swap(std.fb* _Left, std.fb* _Right)
    {
        // An element is never passed to qmq together with itself, because equal pointers skip the
        // call.
        if (_Left != _Right)
        {
            qmq(_Left, _Right);
        }
    }

    internal static CM.ExtWallProj* qmf(CM.ExtWallProj* _Arg)
    {
        return _Arg;
    }

    internal static CM.ExtWallProj* qmh(CM.ExtWallProj** _Val)
    {
        return (CM.ExtWallProj*)(*(long*)_Val);
    }

    internal static std.fb* qmj(std.fb* _Arg)
    {
        return _Arg;
    }

    internal static void qmk(std.ahk* __unnamed000, std.fb* _Ptr, std.fb* a)
    {
        uld(_Ptr, a);
    }

    internal static CM.PiketCache.Walls2dCache* qml(CM.PiketCache.Walls2dCache* _Arg)
    {
        return _Arg;
    }

    internal static void qmo(std.fb* a, std.fb* _Right)
    {
        if (a != _Right)
        {
            qmq(a, _Right);
        }
    }

    internal static void Med3(std.fb* _First, std.fb* _Mid, std.fb* _Last, std.ahf _Pred)
    {
        // qms is treated as a less-than test. Once the steps below finish, _First, _Mid and _Last
        // are in order and _Mid holds the median. For example, ranks 3,1,2 become 1,3,2 after this
        // step and then 1,2,3.
        if (qms(_Mid, (sbyte*)_First) && _Mid != _First)
        {
            qmq(_Mid, _First);
        }

        // Only when _Last ranks below _Mid can the value moved into _Mid undercut _First, so that
        // recheck sits inside this branch.
        if (qms(_Last, (sbyte*)_Mid))
        {
            if (_Last != _Mid)
            {
                qmq(_Last, _Mid);
            }

            if (qms(_Mid, (sbyte*)_First) && _Mid != _First)
            {
                qmq(_Mid, _First);
            }
        }
    }

    internal static CM.ExtWallProj** qmw(CM.ExtWallProj** _Arg)
    {
        return _Arg;
    }

    internal static CM.ExtWallProj* qmy(CM.ExtWallProj* _Arg)
    {
        return _Arg;
    }

    internal static void qna(std.ht* _Left, std.ht* _Right)
    {
    }

    internal static void Swap(sbyte** _Left, sbyte** _Right)
    {
        // Exchanges the two pointers themselves; the characters they point to are not moved.
        sbyte* num = *_Left;
        *_Left = *_Right;
        *_Right = num;
    }

    internal static sbyte** qnd(sbyte** _Arg)
    {
        return _Arg;
    }

    internal static void* @new(ulong __unnamed000, void* _Where, aa.__clr_placement_new_t __unnamed002)
    {
        return _Where;
    }

    internal static int qnf()
    {
        // Increments the shared static gwu before reading it, so each call returns a fresh value
        // one above the previous one. The first call returns gwu's starting value plus one.
        gwu++;
        return gwu;
    }

    internal static void* @new(ulong __unnamed000, void* _Where, bf.__clr_placement_new_t __unnamed002)
    {
        return _Where;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool qng()
    {
        // Returns false no matter what state the program is in.
        return false;
    }

    internal static void ParseValue(bool* Value, std.fb* String, bool* WasSuccessful)
    {
        *Value = qnl(String, WasSuccessful);
    }

    internal static void ParseValue(int* Value, std.fb* String, bool* WasSuccessful, [MarshalAs(UnmanagedType.U1)] bool IgnoreEmpty, int Radix)
    {
        *Value = qnm(String, WasSuccessful, IgnoreEmpty, Radix);
    }

    internal static void ParseValue(long* Value, std.fb* String, bool* WasSuccessful, [MarshalAs(UnmanagedType.U1)] bool IgnoreEmpty, int Radix)
    {
        *Value = qnn(String, WasSuccessful, IgnoreEmpty, Radix);
    }

    internal static void ParseValue(double* Value, std.fb* String, bool* WasSuccessful, [MarshalAs(UnmanagedType.U1)] bool IgnoreEmpty)
    {
        *Value = qno(String, WasSuccessful, IgnoreEmpty);
    }

    internal static void qnr()
    {
    }

    internal static sbyte* CStr(std.fb* a)
    {
        // Reinterprets the string object as the other type and returns the character pointer that
        // ljv gives back.
        return ljv((std.hn*)a);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool qkv(std.fb* _Left, sbyte* _Right)
    {
        return qlv(_Left, _Right);
    }

    internal static ulong FindLastOfPosVectorized(sbyte* _Haystack, ulong _Haystack_length, sbyte* _Needle, ulong _Needle_length)
    {
        // Forwards all four arguments to the library search routine and returns its position
        // result unchanged.
        return __std_find_last_of_trivial_pos_1(_Haystack, _Haystack_length, _Needle, _Needle_length);
    }

    internal static sbyte* SearchVectorized(sbyte* _First1, sbyte* _Last1, sbyte* _First2, ulong _Count2)
    {
        return (sbyte*)__std_search_1(_First1, _Last1, _First2, _Count2);
    }

    internal static void* @new(ulong __unnamed000, void* _Where, l.__clr_placement_new_t __unnamed002)
    {
        return _Where;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool signbit(double _X)
    {
        int result;
        // Any nonzero result from _dsign maps to true, and zero maps to false.
        if (_dsign(_X) == 0)
        {
            result = 0;
        }
        else
        {
            result = 1;
        }

        return (byte)result != 0;
    }

    internal static int qou()
    {
        // Fixed constants: int.MaxValue here, and uint.MaxValue in qov.
        return int.MaxValue;
    }

    internal static uint qov()
    {
        return uint.MaxValue;
    }

    internal static sbyte qpb(sbyte value)
    {
        return value;
    }

    [return: MarshalAs(UnmanagedType.U2)]
    internal static char qpc(sbyte value)
    {
        // In the default unchecked context, the cast sign-extends. For example, -1 becomes U+FFFF,
        // while 65 becomes 'A'.
        return (char)value;
    }

    [return: MarshalAs(UnmanagedType.U2)]
    internal static char qpc([MarshalAs(UnmanagedType.U2)] char value)
    {
        return value;
    }

    internal static fmt.@internal.Value.Type GetArgType(fmt.ArgList* a, uint index)
    {
        // Each argument type takes 4 bits of the first word, at bits index*4 through index*4+3.
        // For example, index 2 shifts the mask 15 left by 8, keeps bits 8 to 11 and shifts them
        // back down to a value from 0 to 15. A 64-bit word holds 16 such slots, for indices 0 to
        // 15.
        uint num = index * 4;
        return (fmt.@internal.Value.Type)(int)(long)((ulong)(15L << (int)num & *(long*)a) >> (int)num);
    }

    /// <summary>
    /// Clearing the word makes every argument type read as 0 in GetArgType.
    /// </summary>
    internal static fmt.ArgList* ConstructArgList(fmt.ArgList* a)
    {
        *(long*)a = 0L;
        return a;
    }

    internal static uint GetWidth(fmt.WidthSpec* a)
    {
        // Reads the stored int and reinterprets it as unsigned, so a stored -1 comes back as
        // 4294967295.
        return (uint)(*(int*)a);
    }

    internal static int GetPrecision(fmt.AlignSpec* a)
    {
        // Returns -1 for every spec; the spec's contents are not read.
        return -1;
    }

    internal static fmt.ArgList* GetArgs(fmt.@internal.FormatterBase* a)
    {
        // The formatter's start address is used as its ArgList, so GetArgType reads the
        // formatter's first word.
        return (fmt.ArgList*)a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool qqm(int _0)
    {
        // Returns true for any int argument.
        return true;
    }

    internal static fmt.l.WidthHandler* ConstructWidthHandler(fmt.l.WidthHandler* a, fmt.FormatSpec* spec)
    {
        *(long*)a = (long)spec;
        return a;
    }
}
