/*
 * Static helpers that work on memory the caller owns, reached only through raw pointers. They
 * cover five jobs: sizing allocations with a 64-bit overflow guard, storing or reading one pointer
 * in the first 8 bytes of small wrapper structs, finding array elements as base address plus
 * position times a fixed element size, comparing two positions by their stored pointers, and
 * passing insertion or cleanup on to other Module1 routines. Small math helpers handle Radian
 * floats, a blow-strength factor and index wrapping inside a polygon span. The class keeps no
 * fields, so its only state is the caller's memory. A wrapper's first 8 bytes must be set, by
 * zeroing or by storing a pointer, before any comparison or dereference reads them.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

internal partial class Module1
{
    /// <summary>
    /// Frees the block at _Ptr through delete with a fixed size of 24 bytes, so _Ptr must point to
    /// a block of exactly that size.
    /// </summary>
    internal static unsafe void Deallocate(std.jy* _Al, std.jr* _Ptr)
    {
        delete((void*)_Ptr, 24UL);
    }

    /// <summary>
    /// Gives the byte count for _Count elements of 48 bytes. The guard compares against
    /// ulong.MaxValue / 48, which is 384307168202282325, so lfd() is called for any count whose
    /// product would not fit in 64 bits. A count of 10 returns 480.
    /// </summary>
    internal static ulong GetSizeOfN48(ulong _Count)
    {
        if (_Count > ulong.MaxValue / 48) { lfd(); }
        return _Count * 48;
    }

    /// <summary>
    /// Has an empty body, so calling it on any range, including an empty one, leaves the memory
    /// untouched.
    /// </summary>
    internal static unsafe void DestroyRange(CM.OutputLine* _First, CM.OutputLine* _Last, std.mq* _Al)
    {
    }

    internal static unsafe void DestroyRange(CM.OutputPoly* _First, CM.OutputPoly* _Last, std.mr* _Al)
    {
    }

    /// <summary>
    /// Same guard as GetSizeOfN48 with a 24-byte stride. The limit is ulong.MaxValue / 24, which is
    /// 768614336404564650, and a count of 3 returns 72.
    /// </summary>
    internal static ulong GetSizeOfN24(ulong _Count)
    {
        if (_Count > ulong.MaxValue / 24) { lfd(); }
        return _Count * 24;
    }

    /// <summary>
    /// The pointer goes into the first 8 bytes of a. ConstructTupleVal writes the same place and Get reads it
    /// back from there, so all three must agree on that offset.
    /// </summary>
    internal static unsafe std.lv* ConstructTuple(std.lv* a, std._Exact_args_t _Tag, CM.OutputType* _This_arg)
    {
        *(long*)a = (long)_This_arg;
        return a;
    }

    /// <summary>
    /// Returns the same pointer it receives, without copying the pointed-to value. The other
    /// Forward overloads below do the same for their types.
    /// </summary>
    internal static unsafe CM.LineBesier3* Forward(CM.LineBesier3* _Arg)
    {
        return _Arg;
    }

    internal static unsafe std.ee* Forward(std.ee* _Arg)
    {
        return _Arg;
    }

    internal static unsafe std.ef* Forward(std.ef* _Arg)
    {
        return _Arg;
    }

    internal static unsafe std.eg* Forward(std.eg* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Has an empty body: *_Obj is neither read nor changed, and lze and lzf below behave the same
    /// way.
    /// </summary>
    internal static unsafe void lzd(std.jl** _Obj)
    {
    }

    internal static unsafe void lze(std.jo** _Obj)
    {
    }

    internal static unsafe void lzf(std.jr** _Obj)
    {
    }

    /// <summary>
    /// Returns a without writing any of its bytes, so its contents stay as the caller left them.
    /// </summary>
    internal static unsafe std.fp* ConstructTuple(std.fp* a, std._Exact_args_t _Tag)
    {
        return a;
    }

    /// <summary>
    /// Stores _Arg as a 64-bit address in the first 8 bytes of a. A null _Arg stores zero.
    /// </summary>
    internal static unsafe std.mx* ConstructTupleVal(std.mx* a, CM.OutputType* _Arg)
    {
        *(long*)a = (long)_Arg;
        return a;
    }

    /// <summary>
    /// _Tuple must be non-null, because its first 8 bytes are read without a check.
    /// </summary>
    internal static unsafe CM.OutputType* Get(std.lv* _Tuple)
    {
        return (CM.OutputType*)(*(long*)_Tuple);
    }

    /// <summary>
    /// Returns its argument unchanged, and the next two overloads do the same for their types.
    /// </summary>
    internal static unsafe std.ee* AddressOf(std.ee* _Val)
    {
        return _Val;
    }

    internal static unsafe std.ef* AddressOf(std.ef* _Val)
    {
        return _Val;
    }

    internal static unsafe std.eg* AddressOf(std.eg* _Val)
    {
        return _Val;
    }

    internal static unsafe std.lv* Forward(std.lv* _Arg)
    {
        return _Arg;
    }

    internal static unsafe std.mq* lzw(std.mq* a)
    {
        return a;
    }

    internal static unsafe std.mr* lzy(std.mr* a)
    {
        return a;
    }

    /// <summary>
    /// Placement form: no memory is allocated and _Size is not consulted. The caller constructs the
    /// object directly at _Where, which must already hold at least _Size bytes.
    /// </summary>
    internal static unsafe void* @new(ulong _Size, void* _Where, bg.__clr_placement_new_t _Tag)
    {
        return _Where;
    }

    /// <summary>
    /// Returns the largest finite float, about 3.4e38, which is not infinity. A value that
    /// overflowed to +infinity still compares greater than this, but never greater than FloatInfinity().
    /// </summary>
    internal static float FloatMax()
    {
        return float.MaxValue;
    }

    /// <summary>
    /// Every finite float compares less than this value, while NaN compares false against it in
    /// both directions.
    /// </summary>
    internal static float FloatInfinity()
    {
        return float.PositiveInfinity;
    }

    /// <summary>
    /// Returns null for every argument, so callers get no container from any iterator passed in.
    /// </summary>
    internal static unsafe std._Container_base0* GetContainer(std._Iterator_base0* a)
    {
        return null;
    }

    /// <summary>
    /// Narrows nothing: the float argument goes straight to the C runtime sinf and is taken in
    /// radians.
    /// </summary>
    internal static float sin(float _Xx)
    {
        return sinf(_Xx);
    }

    /// <summary>
    /// Writes r into the first 4 bytes of a. ValueRadians, Subtract and GreaterThan all read a
    /// Radian from that same offset.
    /// </summary>
    internal static unsafe Ogre.Radian* ConstructRadian(Ogre.Radian* a, float r)
    {
        *(float*)a = r;
        return a;
    }

    internal static unsafe float ValueRadians(Ogre.Radian* a)
    {
        return *(float*)a;
    }

    /// <summary>
    /// The result goes into b, not a: b receives a minus r, and b is returned. For example, a = 1.5
    /// and r = 0.5 leave 1.0 in b, and a is unchanged.
    /// </summary>
    internal static unsafe Ogre.Radian* Subtract(Ogre.Radian* a, Ogre.Radian* b, Ogre.Radian* r)
    {
        *(float*)b = (*(float*)a - *(float*)r);
        return b;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool GreaterThan(Ogre.Radian* a, Ogre.Radian* r)
    {
        // Compares the raw stored floats, so the result is false if either value is NaN.
        return *(float*)a > *(float*)r;
    }

    internal static unsafe Ogre.Vector3* lgq(Ogre.Vector3* a)
    {
        return a;
    }

    /// <summary>
    /// Returns the negation of mbe applied to the same two pointers in the same order.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(CM.CaveViewPrefs* a, CM.CaveViewPrefs* o2)
    {
        return !mbe(a, o2);
    }

    /// <summary>
    /// Passes c, a and f to mbl in that order, then returns a rather than c.
    /// </summary>
    internal static unsafe CM.Color* Multiply(CM.Color* a, float f, CM.Color* c)
    {
        mbl(c, a, f);
        return a;
    }

    /// <summary>
    /// Reads the first int of each Piket and passes those two ints to the int overload of mcj.
    /// </summary>
    internal static unsafe CM.EdgeInfo* mcj(CM.Cave* a, CM.Piket* from, CM.Piket* to)
    {
        return mcj(a, *(int*)from, *(int*)to);
    }

    /// <summary>
    /// Reinterprets a as the pointer type the matching Destroy overload expects, at the same
    /// address. The one-line wrappers below that end in Destroy or Tidy follow this same pattern.
    /// </summary>
    internal static unsafe void mcn(std.sc* a)
    {
        Destroy((std.vb*)a);
    }

    internal static unsafe void mco(std.sd* a)
    {
        Destroy((std.uz*)a);
    }

    internal static unsafe void mcs(std.se* a)
    {
        Destroy((std.fx*)a);
    }

    /// <summary>
    /// Clearing the first 8 bytes stores a null position. The NotEquals and AreEqual overloads
    /// compare exactly these 8 bytes, so two cleared positions count as equal.
    /// </summary>
    internal static unsafe std.si* mdb(std.si* a)
    {
        *(long*)a = 0;
        return a;
    }

    internal static unsafe std.sj* mdc(std.sj* a)
    {
        *(long*)a = 0;
        return a;
    }

    internal static unsafe void mdj(std.sk* a)
    {
        Destroy((std.ur*)a);
    }

    /// <summary>
    /// Hands both operands to mjx as the same addresses under another pointer type, then returns a
    /// so the result can be used as the left operand again.
    /// </summary>
    [SpecialName]
    internal static unsafe wykobi.sp* mdt(wykobi.sp* a, wykobi.sp* A_0)
    {
        mjx((std.uk*)a, (std.uk*)A_0);
        return a;
    }

    internal static unsafe void mdv(std.sq* a)
    {
        Destroy((std.ud*)a);
    }

    internal static unsafe std.sr* mdw(std.sr* a)
    {
        *(long*)a = 0;
        return a;
    }

    internal static unsafe std.ss* mdx(std.ss* a)
    {
        *(long*)a = 0;
        return a;
    }

    internal static unsafe std.st* mdy(std.st* a)
    {
        *(long*)a = 0;
        return a;
    }

    /// <summary>
    /// Has an empty body, so the Cave is not read or changed.
    /// </summary>
    internal static unsafe void mee(CM.Cave* a)
    {
    }

    /// <summary>
    /// Maps each speed to a fraction that grows with speed: verySlow is 1/6 (about 0.167), slow
    /// 0.25, normal about 0.333, and fast 1/2.2 (about 0.455). Any other enum value keeps the
    /// initial 0.
    /// </summary>
    internal static float BlowStrengthFactor(CM.WallsTrianglesBlowStrength wallsTrianglesBlowStrength)
    {
        float result = 0.0f;
        switch (wallsTrianglesBlowStrength)
        {
        case CM.WallsTrianglesBlowStrength.verySlow:
            result = 1.0f / 6.0f;
            break;
        case CM.WallsTrianglesBlowStrength.slow:
            result = 1.0f / 4.0f;
            break;
        case CM.WallsTrianglesBlowStrength.normal:
            result = 1.0f / 3.0f;
            break;
        case CM.WallsTrianglesBlowStrength.fast:
            // The division is done in double and then narrowed to float, which gives about 0.4545.
            result = (float)(1.0 / 2.2);
            break;
        }
        return result;
    }

    internal static unsafe void mfc(std.mp* poly, int startPolyIdx, int finishPolyIdx)
    {
    }

    /// <summary>
    /// Moves forward one step inside the span from start to finish. If start is less than finish,
    /// passing finish wraps to start, so start 2, finish 5 and idx 5 give 2. Otherwise, including
    /// when start equals finish, only polySize wraps to 0, so polySize 8 and idx 7 give 0, and the
    /// caller must detect reaching finish itself.
    /// </summary>
    internal static int NextPolyIndex(int idx, int polySize, int start, int finish)
    {
        idx = idx + 1;
        if (start < finish)
        {
            // not going around vertical polysize border
            if (idx > finish)
            {
                idx = start;
            }
        }
        else
        {
            // going around vertical polysize border
            idx = (idx < polySize) ? idx : 0;
        }
        return idx;
    }

    /// <summary>
    /// Backward counterpart of NextPolyIndex, with the same rule for which span crosses the list end. In a
    /// non-crossing span, stepping below start wraps to finish, so start 2, finish 5 and idx 2 give
    /// 5. In a crossing span (start &gt;= finish), a decremented index below 0 is replaced by
    /// polySize - 1; polySize 8 and idx 0 give 7.
    /// </summary>
    internal static int PrevPolyIndex(int idx, int polySize, int start, int finish)
    {
        idx = idx - 1;
        if (start < finish)
        {
            // not going around vertical polysize border
            if (idx < start)
            {
                idx = finish;
            }
        }
        else if (idx < 0)
        {
            //  going around vertical polysize border
            idx = polySize - 1;
        }
        return idx;
    }

    /// <summary>
    /// Passes c for both color arguments of the six-argument mga, so both ends receive the same
    /// color.
    /// </summary>
    internal static unsafe void mga(CM.Cave* f, CM.OutputType type, Ogre.Vector3 a, Ogre.Vector3 b, CM.Color* c)
    {
        mga(f, type, a, b, c, c);
    }

    internal static unsafe void mgf(std.te* a)
    {
        Destroy((std.tl*)a);
    }

    internal static unsafe void mgg(std.tf* a)
    {
        Destroy((std.tk*)a);
    }

    /// <summary>
    /// Reads the node pointer stored in the first 8 bytes of a and returns the address 28 bytes
    /// past it. mgl, mhj, mhm, mqf and mqt use the same offset on their node types.
    /// </summary>
    internal static unsafe std.th* mgh(std.tg* a)
    {
        return (std.th*)(*(long*)a + 28);
    }

    /// <summary>
    /// True when the two positions hold different node pointers in their first 8 bytes.
    /// The stored values are never compared.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.ti* a, std.ti* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe int* mgl(std.tj* a)
    {
        return (int*)(*(long*)a + 28);
    }

    /// <summary>
    /// Passes the same address as two pointer types to ndm; nothing is freed here directly.
    /// </summary>
    internal static unsafe void Destroy(std.tk* a)
    {
        ndm((std.wa*)a, (std.wb*)a);
    }

    /// <summary>
    /// ndq does the lookup, and its result pointer is stored in b's first 8 bytes, so b compares
    /// with the positions built by mpo and mpy through those bytes.
    /// </summary>
    internal static unsafe std.tg* Find(std.tl* a, std.tg* b, int* _Keyval)
    {
        *(long*)b = (long)ndq(a, _Keyval);
        return b;
    }

    /// <summary>
    /// Copies the first 8 bytes of a into b, so b starts out holding the same pointer a holds.
    /// </summary>
    internal static unsafe std.tg* mgw(std.tl* a, std.tg* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void Destroy(std.tl* a)
    {
        ndr((std.vh*)a, (std.wd*)a);
    }

    /// <summary>
    /// Forwards insertion of one element to nds without touching the element here.
    /// </summary>
    internal static unsafe void mgz(std.fs* a, CM.OutputLine* _Val)
    {
        nds(a, _Val);
    }

    internal static unsafe void mhb(std.fr* a, CM.OutputPoly* _Val)
    {
        ndt(a, _Val);
    }

    /// <summary>
    /// Element address is base + pos * 20; pos is not checked against the size.
    /// </summary>
    internal static unsafe std.tn* mhc(std.tc* a, ulong _Pos)
    {
        return (std.tn*)((long)(_Pos * 20) + *(long*)a);
    }

    internal static unsafe void mhf(std.tc* a, std.tn* _Val)
    {
        ndv(a, _Val);
    }

    internal static unsafe void mhg(std.tc* a)
    {
        mqr(a);
    }

    /// <summary>
    /// Position inequality depends only on the stored pointers, so two positions in different
    /// containers with equal pointers compare equal.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.tp* a, std.tp* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe std.tq* mhj(std.tp* a)
    {
        return (std.tq*)(*(long*)a + 28);
    }

    internal static unsafe std.tq* mhm(std.tr* a)
    {
        return (std.tq*)(*(long*)a + 28);
    }

    internal static unsafe void mhp(std.td* a)
    {
        mqx(a);
    }

    internal static unsafe void mht(std.sz* a, std.ts* _Val)
    {
        nee(a, _Val);
    }

    internal static unsafe void mhu(std.sz* a)
    {
        mra(a);
    }

    /// <summary>
    /// Same addressing as mhc with a 24-byte stride, so position 3 lands at base + 72. The position
    /// is not checked against the size.
    /// </summary>
    internal static unsafe CM.ExtWallProj* mhx(std.ta* a, ulong _Pos)
    {
        return (CM.ExtWallProj*)((long)(_Pos * 24) + *(long*)a);
    }

    internal static unsafe void mhz(std.ta* a)
    {
        mrf(a);
    }

    internal static unsafe void mie(std.tt* a)
    {
        mrh(a);
    }

    internal static unsafe void mif(std.tu* a)
    {
        Tidy(a);
    }

    internal static unsafe void mii(std.tv* a)
    {
        mrm(a);
    }

    internal static unsafe void mij(std.tw* a)
    {
        mro(a);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.ra* a, std.ra* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    /// <summary>
    /// Returns the stored pointer itself, which is the element slot the position refers to.
    /// </summary>
    internal static unsafe CM.Piket** Dereference(std.ra* a)
    {
        return (CM.Piket**)(*(long*)a);
    }

    /// <summary>
    /// Offsets the stored node pointer by 32 bytes. mrt computes the same address, and mit uses the
    /// same offset for its node type.
    /// </summary>
    internal static unsafe std.tx* mio(std.sr* a)
    {
        return (std.tx*)(*(long*)a + 32);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.ss* a, std.ss* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe std.ty* miq(std.ty* a)
    {
        *(long*)a = 0;
        return a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.st* a, std.st* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe CM.PiketWall** mit(std.st* a)
    {
        return (CM.PiketWall**)(*(long*)a + 32);
    }

    internal static unsafe std.tz* miu(std.tz* a)
    {
        *(long*)a = 0;
        return a;
    }

    /// <summary>
    /// Copies the pointer from a's first 8 bytes into b, so both positions start at the same node.
    /// </summary>
    internal static unsafe std.st* miv(std.ua* a, std.st* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    /// <summary>
    /// Stores p as a 64-bit address in the first 8 bytes of a. A null p stores zero.
    /// </summary>
    internal static unsafe CM.qu* mix(CM.qu* a, CM.PiketWall* p)
    {
        *(long*)a = (long)p;
        return a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.ub* a, std.ub* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe std.sr* mjb(std.ud* a, std.sr* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void Destroy(std.ud* a)
    {
        ner((std.vl*)a, (std.wm*)a);
    }

    /// <summary>
    /// Float elements are 4 bytes apart, so position 5 is base + 20.
    /// </summary>
    internal static unsafe float* mje(std.ue* a, ulong _Pos)
    {
        return (float*)((long)(_Pos * 4) + *(long*)a);
    }

    internal static unsafe void mjf(std.ue* a)
    {
        msd(a);
    }

    internal static unsafe std.uf* mjh(std.uf* a)
    {
        return a;
    }

    internal static unsafe void mji(wykobi.sp* a)
    {
        msg((std.uk*)a);
    }

    internal static unsafe void mjm(wykobi.uh* a)
    {
    }

    /// <summary>
    /// Vector3 elements are 12 bytes apart, so position 2 is base + 24.
    /// </summary>
    internal static unsafe Ogre.Vector3* mjp(std.uj* a, ulong _Pos)
    {
        return (Ogre.Vector3*)((long)(_Pos * 12) + *(long*)a);
    }

    internal static unsafe void mjr(std.uj* a, Ogre.Vector3* _Val)
    {
        neu(a, _Val);
    }

    internal static unsafe void mjs(std.uj* a)
    {
        mse(a);
    }

    internal static unsafe void mjv(std.uk* a, wykobi.uh* _Val)
    {
        ney(a, _Val);
    }

    internal static unsafe void mjw(std.uk* a)
    {
        msg(a);
    }

    internal static unsafe void mjy(wykobi.ul* a)
    {
    }

    /// <summary>
    /// Each WallTriangle occupies 80 bytes, so position 1 is base + 80.
    /// </summary>
    internal static unsafe CM.WallTriangle* mka(std.sy* a, ulong _Pos)
    {
        return (CM.WallTriangle*)((long)(_Pos * 80) + *(long*)a);
    }

    internal static unsafe std.rf* mke(std.sy* a, std.rf* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void mkf(std.sy* a, CM.WallTriangle* _Val)
    {
        nfe(a, _Val);
    }

    internal static unsafe void mkg(std.sy* a)
    {
        msk(a);
    }

    internal static unsafe void mkk(std.um* a)
    {
        msm(a);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.uo* a, std.uo* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    /// <summary>
    /// Elements are 8-byte pointers, so position 4 is base + 32. mow and umm below use the same
    /// arithmetic.
    /// </summary>
    internal static unsafe CM.Piket** mkp(std.so* a, ulong _Pos)
    {
        return (CM.Piket**)((long)(_Pos * 8) + *(long*)a);
    }

    internal static unsafe std.qt* mkt(std.so* a, std.qt* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void mkv(std.so* a, CM.Piket** _Val)
    {
        nfm(a, _Val);
    }

    internal static unsafe void mkw(std.so* a)
    {
        mst(a);
    }

    internal static unsafe std.up* mky(std.up* _Arg)
    {
        return _Arg;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.qq* a, std.qq* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe CM.Wall* Dereference(std.qq* a)
    {
        return (CM.Wall*)(*(long*)a);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.uq* a, std.uq* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.uq* a, std.uq* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    /// <summary>
    /// Offsets the stored pointer by 16 bytes. mlx, mme and mmh use the same offset for their
    /// types.
    /// </summary>
    internal static unsafe CM.Piket** mlf(std.uq* a)
    {
        return (CM.Piket**)(*(long*)a + 16);
    }

    /// <summary>
    /// EdgeInfo elements are 28 bytes apart, so position 2 is base + 56.
    /// </summary>
    internal static unsafe CM.EdgeInfo* mlg(std.sm* a, ulong _Pos)
    {
        return (CM.EdgeInfo*)((long)(_Pos * 28) + *(long*)a);
    }

    internal static unsafe void mlj(std.sm* a, CM.EdgeInfo* _Val)
    {
        nfv(a, _Val);
    }

    internal static unsafe void mlk(std.sm* a)
    {
        msz(a);
    }

    /// <summary>
    /// Passes the pointer held in a's first 8 bytes to nfx as a separate second argument, along
    /// with a itself.
    /// </summary>
    internal static unsafe void mlm(std.sl* a, CM.Piket** _Val)
    {
        nfx(a, *(long*)a, _Val);
    }

    internal static unsafe std.uq* mlo(std.sl* a, std.uq* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void mlq(std.sl* a)
    {
        Tidy(a);
    }

    internal static unsafe void Destroy(std.ur* a)
    {
        ngc((std.wu*)a, (std.wv*)a);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.us* a, std.us* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe int* mlx(std.us* a)
    {
        return (int*)(*(long*)a + 16);
    }

    /// <summary>
    /// Elements are 56 bytes apart, so position 2 is base + 112.
    /// </summary>
    internal static unsafe CM.CrossPiketLineBesier3* mly(std.fu* a, ulong _Pos)
    {
        return (CM.CrossPiketLineBesier3*)((long)(_Pos * 56) + *(long*)a);
    }

    internal static unsafe void mmb(std.fu* a, CM.CrossPiketLineBesier3* _Val)
    {
        nge(a, _Val);
    }

    internal static unsafe std.ut* mme(std.si* a)
    {
        return (std.ut*)(*(long*)a + 16);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.sj* a, std.sj* _Right)
    {
        return *(long*)a != *(long*)_Right;
    }

    internal static unsafe std.ut* mmh(std.sj* a)
    {
        return (std.ut*)(*(long*)a + 16);
    }

    internal static unsafe std.uu* mmi(std.uu* a)
    {
        *(long*)a = 0;
        return a;
    }

    internal static unsafe void mmk(std.uv* a)
    {
        mtn(a);
    }

    /// <summary>
    /// ngm writes its result into b, which is then returned. b must point to writable storage.
    /// </summary>
    internal static unsafe std.uw* mmm(std.sh* a, std.uw* b, int* _Val)
    {
        ngm(a, b, _Val);
        return b;
    }

    internal static unsafe std.rh* mmq(std.ux* a, std.rh* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void mms(std.ux* a)
    {
        Tidy(a);
    }

    internal static unsafe std.uy* mmu(std.uy* a)
    {
        return a;
    }

    internal static unsafe void Destroy(std.fx* a)
    {
        ngt((std.jv*)a, (std.wz*)a);
    }

    internal static unsafe void mmz(std.kz* a)
    {
        mua(a);
    }

    internal static unsafe void mna(std.jx* a)
    {
        Tidy(a);
    }

    internal static unsafe void mnc(std.lc* a)
    {
        mue(a);
    }

    internal static unsafe void mnd(std.jz* a)
    {
        mug(a);
    }

    internal static unsafe void mnf(std.lf* a)
    {
        mui(a);
    }

    internal static unsafe void mng(std.kb* a)
    {
        muk(a);
    }

    internal static unsafe void Destroy(std.uz* a)
    {
        ngz((std.xd*)a, (std.xf*)a);
    }

    /// <summary>
    /// Elements are 100 bytes apart, so position 3 is base + 300.
    /// </summary>
    internal static unsafe CM.VerticeTriangle* mnl(std.va* a, ulong _Pos)
    {
        return (CM.VerticeTriangle*)((long)(_Pos * 100) + *(long*)a);
    }

    internal static unsafe void mno(std.va* a, CM.VerticeTriangle* _Val)
    {
        nhc(a, _Val);
    }

    internal static unsafe void mnp(std.va* a)
    {
        mus(a);
    }

    /// <summary>
    /// Stores the pointer returned by nhg into b's first 8 bytes, in the same way as the Find
    /// overload above.
    /// </summary>
    internal static unsafe std.tp* Find(std.vb* a, std.tp* b, std.nj* _Keyval)
    {
        *(long*)b = (long)nhg(a, _Keyval);
        return b;
    }

    internal static unsafe std.tp* mnw(std.vb* a, std.tp* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void Destroy(std.vb* a)
    {
        nhh((std.vs*)a, (std.xi*)a);
    }

    internal static unsafe void mnz(std.vd* a)
    {
        mux(a);
    }

    internal static unsafe void mod(std.ve* a)
    {
        muz(a);
    }

    /// <summary>
    /// Elements are 16 bytes apart; mpi below uses the same stride for its element type.
    /// </summary>
    internal static unsafe CM.PiketWall* moe(std.gb* a, ulong _Pos)
    {
        return (CM.PiketWall*)((long)(_Pos * 16) + *(long*)a);
    }

    internal static unsafe std.qv* moi(std.gb* a, std.qv* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void moj(std.gb* a, CM.PiketWall* _Val)
    {
        nhk(a, _Val);
    }

    internal static unsafe void mok(std.gb* a)
    {
        mvf(a);
    }

    internal static unsafe void mom(std.gc* a, CM.PiketInfo* _Val)
    {
        nhm(a, _Val);
    }

    internal static unsafe void mon(std.gc* a)
    {
        mvg(a);
    }

    internal static unsafe std.qq* mor(std.gd* a, std.qq* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void mot(std.gd* a)
    {
        mvi(a);
    }

    internal static unsafe CM.Piket** mow(std.ge* a, ulong _Pos)
    {
        return (CM.Piket**)((long)(_Pos * 8) + *(long*)a);
    }

    internal static unsafe CM.Piket** umm(std.ge* a, ulong _Pos)
    {
        return (CM.Piket**)((long)(_Pos * 8) + *(long*)a);
    }

    /// <summary>
    /// Returns the pointer stored at the start of the vector, which is the address of element 0.
    /// </summary>
    internal static unsafe CM.Piket** mpa(std.ge* a)
    {
        return (CM.Piket**)(*(long*)a);
    }

    internal static unsafe std.ra* mpc(std.ge* a, std.ra* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe std.qz* mpc(std.ge* a, std.qz* b)
    {
        *(long*)b = *(long*)a;
        return b;
    }

    internal static unsafe void mpd(std.ge* a, CM.Piket** _Val)
    {
        nhv(a, _Val);
    }

    internal static unsafe void mpe(std.ge* a)
    {
        mvl(a);
    }

    internal static unsafe void mpg(std.gf* a)
    {
        mvm(a);
    }

    internal static unsafe CM.WallProj* mpi(std.mp* a, ulong _Pos)
    {
        return (CM.WallProj*)((long)(_Pos * 16) + *(long*)a);
    }

    internal static unsafe void mpk(wykobi.gg* a)
    {
    }

    /// <summary>
    /// The result comes only from nkq(_Keyval); a is not passed on.
    /// </summary>
    internal static unsafe ulong mpm(std.gz* a, int* _Keyval)
    {
        return nkq(_Keyval);
    }

    /// <summary>
    /// Keeps only the node pointer in the first 8 bytes. The second pointer is accepted but not
    /// stored, so comparisons ignore it. The constructors down to mpz follow this same pattern.
    /// </summary>
    internal static unsafe std.tg* mpo(std.tg* a, std.vg* A_0, std.vh* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.st* mdy(std.st* a, std.vi* A_0, std.vj* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.sr* mdw(std.sr* a, std.vk* A_0, std.vl* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe void mpp(wykobi.vm* a)
    {
    }

    /// <summary>
    /// Keeps only the element address, not the container pointer, so the position can be compared
    /// only through that address.
    /// </summary>
    internal static unsafe std.rf* mpq(std.rf* a, CM.WallTriangle* A_0, std._Container_base0* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.qt* mpr(std.qt* a, CM.Piket** A_0, std._Container_base0* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.uq* mps(std.uq* a, std.vn* A_0, std.vo* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.rh* mpt(std.rh* a, std.vp* A_0, std.vq* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.tp* mpu(std.tp* a, std.vr* A_0, std.vs* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.qv* mpv(std.qv* a, CM.PiketWall* A_0, std._Container_base0* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.vf* mpw(std.vf* a, CM.Wall* A_0, std._Container_base0* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.qz* mpx(std.qz* a, CM.Piket** A_0, std._Container_base0* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.ti* mpy(std.ti* a, std.vg* A_0, std.vh* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.ss* mdx(std.ss* a, std.vk* A_0, std.vl* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    internal static unsafe std.us* mpz(std.us* a, std.vp* A_0, std.vq* A_1)
    {
        *(long*)a = (long)A_0;
        return a;
    }

    /// <summary>
    /// Returns its argument unchanged; mqb through mqe do the same for their types.
    /// </summary>
    internal static unsafe std.ut* mqa(std.ut* _Val)
    {
        return _Val;
    }

    internal static unsafe std.ut* mqb(std.ut* _Val)
    {
        return _Val;
    }

    internal static unsafe std.tx* mqc(std.tx* _Val)
    {
        return _Val;
    }

    internal static unsafe std.tq* mqd(std.tq* _Val)
    {
        return _Val;
    }

    internal static unsafe std.th* mqe(std.th* _Val)
    {
        return _Val;
    }

    internal static unsafe std.th* mqf(std.tg* a)
    {
        return (std.th*)(*(long*)a + 28);
    }

    /// <summary>
    /// Counterpart of the ti NotEquals: true exactly when both positions hold the same node
    /// pointer.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.ti* a, std.ti* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    /// <summary>
    /// Stores _Pnode in the first 8 bytes, and the second pointer is not stored.
    /// </summary>
    internal static unsafe std.vy* mqh(std.vy* a, std.vg* _Pnode, std.vh* _Plist)
    {
        *(long*)a = (long)_Pnode;
        return a;
    }

    internal static unsafe std.tj* mqi(std.tj* a, std.vz* _Pnode, std.wa* _Plist)
    {
        *(long*)a = (long)_Pnode;
        return a;
    }

    internal static unsafe void mqj(std.wa* a, std.vz* _Ptr)
    {
    }

    /// <summary>
    /// Returns the same address under another pointer type. mqm, mqo and mqp do the same for their
    /// types.
    /// </summary>
    internal static unsafe std.wa* mql(std.tk* a)
    {
        return (std.wa*)a;
    }

    internal static unsafe std.wb* mqm(std.tk* a)
    {
        return (std.wb*)a;
    }

    internal static unsafe std.vh* mqo(std.tl* a)
    {
        return (std.vh*)a;
    }

    internal static unsafe std.wd* mqp(std.tl* a)
    {
        return (std.wd*)a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.tp* a, std.tp* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    internal static unsafe std.tq* mqt(std.tp* a)
    {
        return (std.tq*)(*(long*)a + 28);
    }

    internal static unsafe std.tr* mqu(std.tr* a, std.vr* _Pnode, std.vs* _Plist)
    {
        *(long*)a = (long)_Pnode;
        return a;
    }

    internal static unsafe std.uy* mqv(std.td* a)
    {
        return (std.uy*)a;
    }

    internal static unsafe std.uy* ums(std.td* a)
    {
        return (std.uy*)a;
    }

    internal static unsafe std.we* mqy(std.sz* a)
    {
        return (std.we*)a;
    }

    internal static unsafe std.we* umt(std.sz* a)
    {
        return (std.we*)a;
    }

    internal static unsafe std.we* mrb(std.we* a, std.we* _Al)
    {
        return a;
    }

    internal static unsafe std.wh* mrd(std.ta* a)
    {
        return (std.wh*)a;
    }

    internal static unsafe std.rg* mrg(std.rg* a, CM.WallTriangle* _Parg, std._Container_base0* _Pvector)
    {
        *(long*)a = (long)_Parg;
        return a;
    }

    /// <summary>
    /// Order matters: nit receives the block address read from a's first 8 bytes, and only
    /// afterwards is that block passed to delete with a fixed size of 40 bytes.
    /// </summary>
    internal static unsafe void Tidy(std.tu* a)
    {
        nit((std.xv*)a, *(long*)a);
        delete((void*)(*(long*)a), 40UL);
    }

    internal static unsafe std.wj* mrk(std.wj* a)
    {
        return a;
    }

    /// <summary>
    /// Sets the first 4 bytes to 0.0f; mrq below does the same for its type.
    /// </summary>
    internal static unsafe std.wi* mrl(std.wi* a)
    {
        *(float*)a = 0.0f;
        return a;
    }

    internal static unsafe std.wl* mrp(std.wl* a)
    {
        return a;
    }

    internal static unsafe std.wk* mrq(std.wk* a)
    {
        *(float*)a = 0.0f;
        return a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.ra* a, std.ra* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    /// <summary>
    /// Advances the stored address by 8 bytes, one pointer-sized element, so an address of 1000
    /// becomes 1008. No bounds are checked.
    /// </summary>
    internal static unsafe std.ra* Increment(std.ra* a)
    {
        *(long*)a = *(long*)a + 8;
        return a;
    }

    internal static unsafe std.ra* mrs(std.ra* a, CM.Piket** _Parg, std._Container_base0* _Pvector)
    {
        *(long*)a = (long)_Parg;
        return a;
    }

    internal static unsafe std.tx* mrt(std.sr* a)
    {
        return (std.tx*)(*(long*)a + 32);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.ss* a, std.ss* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    /// <summary>
    /// mxb receives the same address as a ty and works on it in place, and a is returned for
    /// chaining; mis does the same through mxc.
    /// </summary>
    internal static unsafe std.ss* mrv(std.ss* a)
    {
        mxb((std.ty*)a);
        return a;
    }

    /// <summary>
    /// Overload of miq that stores _Pnode instead of zero, and the second pointer is not stored.
    /// </summary>
    internal static unsafe std.ty* miq(std.ty* a, std.vk* _Pnode, std.vl* _Plist)
    {
        *(long*)a = (long)_Pnode;
        return a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.st* a, std.st* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    internal static unsafe std.st* mis(std.st* a)
    {
        mxc((std.tz*)a);
        return a;
    }

    /// <summary>
    /// Stores _Pnode in the first 8 bytes, and the second pointer is not stored.
    /// </summary>
    internal static unsafe std.tz* miu(std.tz* a, std.vi* _Pnode, std.vj* _Plist)
    {
        *(long*)a = (long)_Pnode;
        return a;
    }

    internal static unsafe std.vj* mrx(std.ua* a)
    {
        return (std.vj*)a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.ub* a, std.ub* _Right)
    {
        return *(long*)a == *(long*)_Right;
    }

    /// <summary>
    /// Keeps only the PiketWall address in the first 8 bytes, and the container pointer is not
    /// stored.
    /// </summary>
    internal static unsafe std.ub* mrz(std.ub* a, CM.PiketWall* _Parg, std._Container_base0* _Pvector)
    {
        *(long*)a = (long)_Parg;
        return a;
    }

    /// <summary>
    /// Returns the same address under another pointer type. msb and msf below do the same.
    /// </summary>
    internal static unsafe std.vl* msa(std.ud* a)
    {
        return (std.vl*)a;
    }

    internal static unsafe std.wm* msb(std.ud* a)
    {
        return (std.wm*)a;
    }

    internal static unsafe std.wo* msf(std.uk* a)
    {
        return (std.wo*)a;
    }
}
