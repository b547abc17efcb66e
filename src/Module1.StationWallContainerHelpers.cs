/*
 * Pointer-level helpers for the CM.Piket, CM.PiketWall and related std containers. Many of them
 * return their argument unchanged or dereference a slot once. Others store an 8-byte pointer into
 * the first field of an iterator or holder, exchange, copy or swap pointer slots, compare or hash
 * keys by address, and free nodes with delete at a fixed byte size. The Allocate overloads that
 * take the count by pointer read it and forward to by-value overloads. Those overloads check the
 * count against an overflow bound, turn it into bytes, and choose null, lxy or @new by size. The
 * GetSizeOfN and MaxSize helpers supply the byte sizes and count limits used around those
 * allocations.
 */
using System.Security;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

internal partial class Module1
{
    /// <summary>
    /// Reads the slot _Val points to once and returns the stored CM.Piket** as it is; no element
    /// behind it is read.
    /// </summary>
    internal unsafe static CM.Piket** oad(CM.Piket*** _Val)
    {
        return *_Val;
    }

    /// <summary>
    /// Writes the pointer held at _UIt into the first 8 bytes of the iterator, so the iterator then
    /// refers to that element; the rest of std.qz is left as it was.
    /// </summary>
    internal unsafe static void SeekTo(std.qz* _It, CM.Piket*** _UIt)
    {
        *(long*)_It = (long)(*_UIt);
    }

    internal unsafe static void oaf(std.ra* _First, std.ra* _Last)
    {
    }

    /// <summary>
    /// The key is read once and passed to __std_find_trivial_8 as a raw 64-bit value. Entries in
    /// [_First, _Last) therefore match only when they hold the very same address. The pointer that
    /// comes back is cast to an element slot.
    /// </summary>
    internal unsafe static CM.Piket** Find(CM.Piket** _First, CM.Piket** _Last, CM.Piket** _Val)
    {
        CM.Piket* ptr = *_Val;
        return (CM.Piket**)__std_find_trivial_8(_First, _Last, (ulong)ptr);
    }

    /// <summary>
    /// Same single dereference as oad: the slot is read once and its CM.Piket** is returned.
    /// </summary>
    internal unsafe static CM.Piket** oah(CM.Piket*** _Val)
    {
        return *_Val;
    }

    /// <summary>
    /// Same store as the std.qz SeekTo: the pointer held at _UIt becomes the first 8 bytes of the
    /// std.ra iterator.
    /// </summary>
    internal unsafe static void SeekTo(std.ra* _It, CM.Piket*** _UIt)
    {
        *(long*)_It = (long)(*_UIt);
    }

    internal unsafe static void oak(std.rf* _First, std.rf* _Last)
    {
    }

    /// <summary>
    /// Returns the pointer unchanged. Helpers of this shape, through to the end of the class, do no
    /// copy, check or conversion.
    /// </summary>
    internal unsafe static float* oao(float* _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.Color* oap(CM.Color* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void oax(std.rh* _First, std.rh* _Last)
    {
    }

    internal unsafe static std.ro* oaz(std.ro* _It)
    {
        return _It;
    }

    internal unsafe static std.ro* oba(std.ro* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Stores the new pointer into the slot and returns the one it replaced, without freeing it, so
    /// the caller still holds the old node. Example: the slot holds A and _New_val holds B;
    /// afterwards the slot holds B and A is returned.
    /// </summary>
    internal unsafe static std.vz* Exchange(std.vz** _Val, std.vz** _New_val)
    {
        std.vz* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    /// <summary>
    /// _Al is not read. The node is released with delete at a fixed size of 32 bytes, whatever the
    /// allocator holds.
    /// </summary>
    internal unsafe static void Deallocate(std.wb* _Al, std.vz* _Ptr)
    {
        delete(_Ptr, 32uL);
    }

    /// <summary>
    /// Same release as the std.wb Deallocate: a 32-byte delete of _Ptr, with the allocator unused.
    /// </summary>
    internal unsafe static void obf(std.wb* _Al, std.vz* _Ptr)
    {
        delete(_Ptr, 32uL);
    }

    /// <summary>
    /// Reinterprets the std.th address as an int pointer at the same address; no value is read.
    /// </summary>
    internal unsafe static int* obg(std.th* _Val)
    {
        return (int*)_Val;
    }

    /// <summary>
    /// Stores _Value into the first 8 bytes of _This and returns _This, so the caller can use the
    /// filled holder directly.
    /// </summary>
    internal unsafe static std.adf* obi(std.adf* _This, int* _Value)
    {
        *(long*)_This = (long)_Value;
        return _This;
    }

    /// <summary>
    /// Frees a std.vg node with a fixed 40-byte delete; _Al is not read.
    /// </summary>
    internal unsafe static void Deallocate(std.wd* _Al, std.vg* _Ptr)
    {
        delete(_Ptr, 40uL);
    }

    internal unsafe static CM.OutputLine* obn(CM.OutputLine* _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.OutputPoly* obq(CM.OutputPoly* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.tn* obt(std.tn* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.uy* obw(std.uy* _Arg)
    {
        return _Arg;
    }

    internal unsafe static int** obx(int** _Arg)
    {
        return _Arg;
    }

    internal unsafe static int** oby(int** _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Reads the iterator slot once and returns the int pointer stored there; the int itself is not
    /// read.
    /// </summary>
    internal unsafe static int* oca(int** _It)
    {
        return *_It;
    }

    internal unsafe static int* ocb(int** _Val)
    {
        return *_Val;
    }

    internal unsafe static std.ts* occ(std.ts* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.we* ocf(std.we* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.ts** ocg(std.ts** _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.ts** och(std.ts** _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Dereferences the iterator slot once and returns the std.ts pointer it holds.
    /// </summary>
    internal unsafe static std.ts* ocj(std.ts** _It)
    {
        return *_It;
    }

    internal unsafe static std.ts* ock(std.ts** _Val)
    {
        return *_Val;
    }

    internal unsafe static std.wh* ocl(std.wh* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// _This is not read. The hash is whatever pid returns for the key slot, so this overload and
    /// the std.aep Hash give the same value for the same key.
    /// </summary>
    internal unsafe static ulong Hash(std.wi* _This, CM.PiketWall** _Keyval)
    {
        return pid(_Keyval);
    }

    internal unsafe static CM.PiketWall** ocp(CM.PiketWall** _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Fills the holder's first 8 bytes with the key slot address and returns the holder.
    /// </summary>
    internal unsafe static std.adh* ocq(std.adh* _This, CM.PiketWall** _Value)
    {
        *(long*)_This = (long)_Value;
        return _This;
    }

    /// <summary>
    /// Views the std.acm address as a slot of CM.PiketWall pointers; no bytes are read or moved.
    /// </summary>
    internal unsafe static CM.PiketWall** ocs(std.acm* _Val)
    {
        return (CM.PiketWall**)_Val;
    }

    /// <summary>
    /// Hash for CM.Piket keys comes entirely from pie; _This plays no part.
    /// </summary>
    internal unsafe static ulong Hash(std.wk* _This, CM.Piket** _Keyval)
    {
        return pie(_Keyval);
    }

    internal unsafe static CM.Piket** ocx(CM.Piket** _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Stores the CM.Piket** into the first 8 bytes of _This and returns _This.
    /// </summary>
    internal unsafe static std.adj* ocy(std.adj* _This, CM.Piket** _Value)
    {
        *(long*)_This = (long)_Value;
        return _This;
    }

    /// <summary>
    /// Reinterprets the std.acl address as a CM.Piket** at the same location.
    /// </summary>
    internal unsafe static CM.Piket** oda(std.acl* _Val)
    {
        return (CM.Piket**)_Val;
    }

    /// <summary>
    /// Frees a std.vk node with a fixed 56-byte delete, the same unit size GetSizeOfN56 works with.
    /// </summary>
    internal unsafe static void Deallocate(std.wm* _Al, std.vk* _Ptr)
    {
        delete(_Ptr, 56uL);
    }

    internal unsafe static std.uf* odj(std.uf* _Arg)
    {
        return _Arg;
    }

    internal unsafe static Ogre.Vector3* odl(Ogre.Vector3* _Arg)
    {
        return _Arg;
    }

    internal unsafe static wykobi.uh* odo(wykobi.uh* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.wo* odr(std.wo* _Arg)
    {
        return _Arg;
    }

    internal unsafe static wykobi.uh** ods(wykobi.uh** _Arg)
    {
        return _Arg;
    }

    internal unsafe static wykobi.uh* odu(wykobi.uh** _It)
    {
        return *_It;
    }

    internal unsafe static CM.WallTriangle* odv(CM.WallTriangle* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.wq* ody(std.wq* _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.WallTriangle** odz(CM.WallTriangle** _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.Piket** oea(CM.Piket** _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.up* oed(std.up* _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.Piket*** oee(CM.Piket*** _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.Piket*** oef(CM.Piket*** _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Dereferences the slot once and returns the CM.Piket** stored there.
    /// </summary>
    internal unsafe static CM.Piket** oeh(CM.Piket*** _It)
    {
        return *_It;
    }

    internal unsafe static CM.EdgeInfo* oei(CM.EdgeInfo* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Frees a std.zz node with a fixed 40-byte delete; _Al is not read.
    /// </summary>
    internal unsafe static void oen(std.wv* _Al, std.zz* _Ptr)
    {
        delete(_Ptr, 40uL);
    }

    /// <summary>
    /// Reads the count through the pointer and forwards to the by-value Allocate for std.hz. The
    /// (ulong)(long) casts leave the 64-bit pattern as it is.
    /// </summary>
    internal unsafe static CM.CrossPiketLineBesier3* Allocate(std.hz* _Al, ulong* _Count)
    {
        return Allocate(_Al, (ulong)(long)(*_Count));
    }

    /// <summary>
    /// Returns the CM.CrossPiketLineBesier3 pointer held in the iterator slot.
    /// </summary>
    internal unsafe static CM.CrossPiketLineBesier3* oeq(CM.CrossPiketLineBesier3** _It)
    {
        return *_It;
    }

    internal unsafe static CM.CrossPiketLineBesier3* oer(CM.CrossPiketLineBesier3* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.hz* oeu(std.hz* _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.CrossPiketLineBesier3** oev(CM.CrossPiketLineBesier3** _Arg)
    {
        return _Arg;
    }

    internal unsafe static void oew(std.rk** _First, std.rk** _Last)
    {
    }

    /// <summary>
    /// Same exchange as the std.vz Exchange: the previous pointer is returned and not freed.
    /// </summary>
    internal unsafe static std.ja* Exchange(std.ja** _Val, std.ja** _New_val)
    {
        std.ja* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static void Deallocate(std.wz* _Al, std.ja* _Ptr)
    {
        // Frees a std.ja node with a 32-byte delete, the same size as for std.vz nodes.
        delete(_Ptr, 32uL);
    }

    internal unsafe static void ofb(std.wz* _Al, std.ja* _Ptr)
    {
        // Same 32-byte release as the std.wz Deallocate.
        delete(_Ptr, 32uL);
    }

    internal unsafe static CM.OutputType* ofc(CM.OutputType* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Stores the CM.OutputType pointer in the first 8 bytes of _This and returns _This.
    /// </summary>
    internal unsafe static std.adl* ofd(std.adl* _This, CM.OutputType* _Value)
    {
        *(long*)_This = (long)_Value;
        return _This;
    }

    internal unsafe static CM.Vertice* ofi(CM.Vertice* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Stores the CM.Vertice pointer in the first 8 bytes of _This and returns _This.
    /// </summary>
    internal unsafe static std.adn* ofj(std.adn* _This, CM.Vertice* _Value)
    {
        *(long*)_This = (long)_Value;
        return _This;
    }

    /// <summary>
    /// Same exchange as the std.vz Exchange, for std.xe nodes.
    /// </summary>
    internal unsafe static std.xe* Exchange(std.xe** _Val, std.xe** _New_val)
    {
        std.xe* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static void Deallocate(std.xf* _Al, std.xe* _Ptr)
    {
        // Frees a std.xe node with a fixed 56-byte delete.
        delete(_Ptr, 56uL);
    }

    internal unsafe static void ofo(std.xf* _Al, std.xe* _Ptr)
    {
        // Same 56-byte release as the std.xf Deallocate.
        delete(_Ptr, 56uL);
    }

    internal unsafe static CM.VerticeTriangle* ofp(CM.VerticeTriangle* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.nj* ofv(std.nj* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Stores the std.nj pointer in the first 8 bytes of _This and returns _This.
    /// </summary>
    internal unsafe static std.adp* ofw(std.adp* _This, std.nj* _Value)
    {
        *(long*)_This = (long)_Value;
        return _This;
    }

    internal unsafe static void oga(std.xi* _Al, std.vr* _Ptr)
    {
        // Frees a std.vr node with a fixed 64-byte delete, the unit size GetSizeOfN64 works with.
        delete(_Ptr, 64uL);
    }

    internal unsafe static CM.PiketWall* ogb(CM.PiketWall* _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.PiketInfo* oge(CM.PiketInfo* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.ie* ogj(std.ie* _Arg)
    {
        return _Arg;
    }

    internal unsafe static CM.Piket*** ogk(CM.Piket*** _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.wc* ogl(std.wc* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std._Zero_then_variadic_args_t* ogm(std._Zero_then_variadic_args_t* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.wj* ogn(std.wj* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void ogp(std.xv* _Al, std.yx* _Ptr)
    {
        // Frees a std.yx node with a fixed 40-byte delete; _Al is not read.
        delete(_Ptr, 40uL);
    }

    internal unsafe static void ogq(std.yx** _Obj)
    {
    }

    internal unsafe static std.wl* ogr(std.wl* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void ogu(std.yz** _Obj)
    {
    }

    internal unsafe static std.wn* ogv(std.wn* _Arg)
    {
        return _Arg;
    }

    internal unsafe static wykobi.uh* ogw(wykobi.uh* _Ptr)
    {
        return _Ptr;
    }

    internal unsafe static void ogx(std.wo* _Al, wykobi.uh* _Ptr)
    {
    }

    internal unsafe static std.vn** ogy(std.vn** _Val)
    {
        return _Val;
    }

    internal unsafe static std.vn** ogz(std.vn** _Arg)
    {
        return _Arg;
    }

    internal unsafe static void oha(std.yi* _Al, std.vn* _Ptr)
    {
        // Frees a std.vn node with a fixed 24-byte delete; _Al is not read.
        delete(_Ptr, 24uL);
    }

    internal unsafe static void ohb(std.vn** _Obj)
    {
    }

    internal unsafe static std.ww* ohc(std.ww* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.uy* ohd(std.uy* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.vp** ohf(std.vp** _Val)
    {
        return _Val;
    }

    internal unsafe static std.vp** ohg(std.vp** _Arg)
    {
        return _Arg;
    }

    internal unsafe static void ohh(std.vp** _Obj)
    {
    }

    internal unsafe static std.ju* ohi(std.ju* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.xa* ohj(std.xa* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.xb* ohl(std.xb* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.xc* ohn(std.xc* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.xg* ohp(std.xg* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.xj* ohq(std.xj* _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.xk* ohr(std.xk* _Arg)
    {
        return _Arg;
    }

    internal unsafe static void ohu(std.xl** _Obj)
    {
    }

    internal unsafe static CM.PiketInfo* ohv(CM.PiketInfo* _Ptr)
    {
        return _Ptr;
    }

    internal unsafe static void Destroy(std.ib* _Al, CM.PiketInfo* _Ptr)
    {
        // Calls olt on the element with a flags value of 0; the allocator argument is not used.
        olt(_Ptr, 0u);
    }

    internal unsafe static CM.PiketCache.Walls2dCache* ohx(CM.PiketCache.Walls2dCache* _Ptr)
    {
        return _Ptr;
    }

    internal unsafe static int* oia(int* _Val)
    {
        return _Val;
    }

    internal unsafe static void oib(std.yn* _Al, int* _Ptr)
    {
    }

    /// <summary>
    /// Copies the pointer stored at _Src into the slot at _Obj. _Src keeps its value, so both slots
    /// then hold the same pointer.
    /// </summary>
    internal unsafe static void oic(std.vz** _Obj, std.vz** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oid(std.vg** _Obj, std.vg** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oie(std.ri** _First, std.ri** _Last)
    {
    }

    internal unsafe static void oig(std.rj** _First, std.rj** _Last)
    {
    }

    /// <summary>
    /// Same slot copy as oic, for std.vk pointers: _Src is left unchanged.
    /// </summary>
    internal unsafe static void oii(std.vk** _Obj, std.vk** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oij(std.zz** _Obj, std.zz** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oil(std.ja** _Obj, std.ja** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oim(std.xe** _Obj, std.xe** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oin(std.vr** _Obj, std.vr** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oio(std.rl** _First, std.rl** _Last)
    {
    }

    internal unsafe static std.yx** oiq(std.yx** _Val)
    {
        return _Val;
    }

    internal unsafe static std.yx** oir(std.yx** _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.yz** ois(std.yz** _Val)
    {
        return _Val;
    }

    internal unsafe static std.yz** oit(std.yz** _Arg)
    {
        return _Arg;
    }

    internal unsafe static std.xl** oiu(std.xl** _Val)
    {
        return _Val;
    }

    internal unsafe static std.xl** oiv(std.xl** _Arg)
    {
        return _Arg;
    }

    internal unsafe static void oiw(std.vr** _Obj)
    {
    }

    internal unsafe static std.tq* oix(std.tq* _Val)
    {
        return _Val;
    }

    internal unsafe static void oiy(std.xi* _Al, std.tq* _Ptr)
    {
    }

    /// <summary>
    /// The new value arrives through an untyped slot but is stored as a raw 8-byte pointer. The
    /// previous std.vr pointer is returned and not freed.
    /// </summary>
    internal unsafe static std.vr* Exchange(std.vr** _Val, void** _New_val)
    {
        std.vr* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static void oja(std.xe** _Obj)
    {
    }

    internal unsafe static std.adq* ojb(std.adq* _Val)
    {
        return _Val;
    }

    internal unsafe static void ojc(std.xf* _Al, std.adq* _Ptr)
    {
    }

    /// <summary>
    /// Same untyped exchange for std.xe slots: the previous node pointer is returned.
    /// </summary>
    internal unsafe static std.xe* Exchange(std.xe** _Val, void** _New_val)
    {
        std.xe* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static void oje(std.vp** _Obj, std.vp** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static std.vp* Exchange(std.vp** _Val, void** _New_val)
    {
        std.vp* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static void ojg(std.vn** _Obj, std.vn** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static CM.Piket** ojh(CM.Piket** _Val)
    {
        return _Val;
    }

    internal unsafe static void oji(std.yi* _Al, CM.Piket** _Ptr)
    {
    }

    internal unsafe static void ojj(std.vk** _Obj)
    {
    }

    /// <summary>
    /// Same untyped exchange for std.vk slots.
    /// </summary>
    internal unsafe static std.vk* Exchange(std.vk** _Val, void** _New_val)
    {
        std.vk* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static std.acl* ojm(std.acl* _Val)
    {
        return _Val;
    }

    internal unsafe static std.yz* Exchange(std.yz** _Val, void** _New_val)
    {
        std.yz* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static std.acm* ojp(std.acm* _Val)
    {
        return _Val;
    }

    internal unsafe static void ojq(std.xv* _Al, std.acm* _Ptr)
    {
    }

    internal unsafe static std.yx* Exchange(std.yx** _Val, void** _New_val)
    {
        std.yx* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static void ojs(std.vg** _Obj)
    {
    }

    internal unsafe static void ojt(std.wd* _Al, std.th* _Ptr)
    {
    }

    internal unsafe static std.vg* Exchange(std.vg** _Val, void** _New_val)
    {
        std.vg* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    /// <summary>
    /// 576460752303423487 is 2^59 - 1, and 32 times it is 2^64 - 32, the largest multiple of 32
    /// that fits in a ulong. Any larger count is sent to lfd before the multiplication. Example: a
    /// count of 3 returns 96.
    /// </summary>
    internal static ulong GetSizeOfN32(ulong _Count)
    {
        if (_Count > 576460752303423487L)
        {
            lfd();
        }

        return _Count * 32;
    }

    internal unsafe static std.vh* ojw(std.vh* _Val)
    {
        return _Val;
    }

    internal unsafe static std.abr* ojx(std.abr* _Val)
    {
        return _Val;
    }

    internal unsafe static int* ojy(int* _First, int* _Last, int* _Dest)
    {
        // Forwards the three pointers to pbu unchanged and returns its result as the end of the
        // written range.
        return pbu(_First, _Last, _Dest);
    }

    internal unsafe static int* ojz(int* _Ptr)
    {
        return _Ptr;
    }

    internal unsafe static void oka(std.uy* _Al, int* _Ptr)
    {
    }

    internal unsafe static CM.WallTriangle* okc(CM.WallTriangle* _Ptr)
    {
        return _Ptr;
    }

    internal unsafe static void okd(std.yx** _Obj, std.yx** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static void oke(std.yz** _Obj, std.yz** _Src)
    {
        *(long*)_Obj = (long)(*_Src);
    }

    internal unsafe static CM.PiketWall* okf(CM.PiketWall* _Ptr)
    {
        return _Ptr;
    }

    /// <summary>
    /// Turns a count of 56-byte units into a byte size, with the same overflow check as GetSizeOfN32.
    /// </summary>
    internal static ulong GetSizeOfN56(ulong _Count)
    {
        // 329406144173384850 * 56 = 18446744073709551600, which is 16 below 2^64. The next count
        // would wrap.
        if (_Count > 329406144173384850L)
        {
            lfd();
        }

        return _Count * 56;
    }

    internal unsafe static std.aby* okh(std.aby* _Val)
    {
        return _Val;
    }

    internal unsafe static CM.Piket** oki(CM.Piket** _Ptr)
    {
        return _Ptr;
    }

    internal unsafe static CM.Wall* okj(CM.Wall* _Ptr)
    {
        return _Ptr;
    }

    internal unsafe static std.wu* okk(std.wu* _Val)
    {
        return _Val;
    }

    internal unsafe static std.vq* okl(std.vq* _Val)
    {
        return _Val;
    }

    internal unsafe static std.jv* okm(std.jv* _Val)
    {
        return _Val;
    }

    /// <summary>
    /// Turns a count of 64-byte units into a byte size, with the same overflow check as GetSizeOfN32.
    /// </summary>
    internal static ulong GetSizeOfN64(ulong _Count)
    {
        // 288230376151711743 is 2^58 - 1, and 64 times it is 2^64 - 64. Example: a count of 2
        // returns 128.
        if (_Count > 288230376151711743L)
        {
            lfd();
        }

        return _Count * 64;
    }

    internal unsafe static std.ia* oko(std.ia* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Swaps in the new CM.PiketWall pointer read from the untyped slot and returns the old one,
    /// which is not deleted.
    /// </summary>
    internal unsafe static CM.PiketWall* Exchange(CM.PiketWall** _Val, void** _New_val)
    {
        CM.PiketWall* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static std.ib* okr(std.ib* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Same exchange for CM.PiketInfo slots: the old pointer goes back to the caller.
    /// </summary>
    internal unsafe static CM.PiketInfo* Exchange(CM.PiketInfo** _Val, void** _New_val)
    {
        CM.PiketInfo* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static std.ic* oku(std.ic* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Same exchange for CM.Wall slots.
    /// </summary>
    internal unsafe static CM.Wall* Exchange(CM.Wall** _Val, void** _New_val)
    {
        CM.Wall* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static std.ih* okx(std.ih* _Arg)
    {
        return _Arg;
    }

    /// <summary>
    /// Same exchange for CM.PiketCache.Walls2dCache slots.
    /// </summary>
    internal unsafe static CM.PiketCache.Walls2dCache* Exchange(CM.PiketCache.Walls2dCache** _Val, void** _New_val)
    {
        CM.PiketCache.Walls2dCache* result = *_Val;
        *(long*)_Val = (long)(*_New_val);
        return result;
    }

    internal unsafe static std.tk* ola(std.tk* _Val)
    {
        return _Val;
    }

    internal unsafe static void olb(std.wb* _Left, std.wb* _Right)
    {
    }

    internal unsafe static int* Allocate(std.uy* _Al, ulong* _Count)
    {
        // Reads the count through the pointer and calls the by-value Allocate for std.uy with the
        // same bits.
        return Allocate(_Al, (ulong)(long)(*_Count));
    }

    internal unsafe static std.ts* Allocate(std.we* _Al, ulong* _Count)
    {
        // Reads the count and calls the std.we Allocate below, which applies the 8-byte overflow
        // bound and the size-based choice of allocator.
        return Allocate(_Al, (ulong)(long)(*_Count));
    }

    /// <summary>
    /// Returns true when the two keys are different pointers, which is the opposite sense to the CM.PiketWall AreEqual.
    /// Only addresses are compared.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool NotEquals(std.wi* _This, CM.PiketWall** _Keyval1, CM.PiketWall** _Keyval2)
    {
        return *_Keyval1 != *_Keyval2;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool NotEquals(std.wk* _This, CM.Piket** _Keyval1, CM.Piket** _Keyval2)
    {
        // Address comparison, as for the CM.PiketWall keys. The CM.Piket contents are never read,
        // so two distinct stations with equal data still count as different.
        return *_Keyval1 != *_Keyval2;
    }

    internal unsafe static float* Allocate(std.uf* _Al, ulong* _Count)
    {
        // Reads the count and forwards it to the float Allocate, where the 4-byte bound and the
        // 4096-byte switch apply.
        return Allocate(_Al, (ulong)(long)(*_Count));
    }

    internal unsafe static wykobi.uh* Allocate(std.wo* _Al, ulong* _Count)
    {
        // Reads the count and forwards it to the wykobi.uh Allocate.
        return Allocate(_Al, (ulong)(long)(*_Count));
    }

    internal unsafe static CM.Piket** Allocate(std.up* _Al, ulong* _Count)
    {
        // Reads the count and forwards it to the std.up Allocate.
        return Allocate(_Al, (ulong)(long)(*_Count));
    }

    /// <summary>
    /// Returns true exactly when the two ints differ.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool NotEquals(std.wx* _This, int* _Keyval1, int* _Keyval2)
    {
        return *_Keyval1 != *_Keyval2;
    }

    internal unsafe static void Swap(std.vz** _Left, std.vz** _Right)
    {
        // Goes through a temporary, so each slot ends with the other's old pointer. If both
        // arguments are the same slot, the value comes out unchanged.
        std.vz* ptr = *_Left;
        *(long*)_Left = (long)(*_Right);
        *(long*)_Right = (long)ptr;
    }

    internal unsafe static void Swap(ulong* _Left, ulong* _Right)
    {
        // Example: slots holding 5 and 9 end up holding 9 and 5. The values are moved as raw
        // 64-bit patterns.
        ulong value = (ulong)(*_Left);
        *(long*)_Left = (long)(*_Right);
        *(long*)_Right = (long)value;
    }

    internal unsafe static void* ScalarDeletingDestructor(wykobi.uh* _This, uint _Flags)
    {
        // Only bit 0 of _Flags decides whether the 8-byte object is freed, and other bits are
        // ignored. Example: flags 2 frees nothing, while flags 3 deletes the block. The same
        // address is returned in both cases.
        if ((_Flags & 1u) != 0)
        {
            delete(_This, 8uL);
        }

        return _This;
    }

    [SpecialName]
    internal unsafe static std.ia* nrr(std.ia* _This, std.ia* _Other)
    {
        // Returns _This; _Other is not read, so nothing is copied across.
        return _This;
    }

    [SpecialName]
    internal unsafe static std.ib* nrt(std.ib* _This, std.ib* _Other)
    {
        return _This;
    }

    [SpecialName]
    internal unsafe static std.ic* nrw(std.ic* _This, std.ic* _Other)
    {
        return _This;
    }

    [SpecialName]
    internal unsafe static std.ih* nrz(std.ih* _This, std.ih* _Other)
    {
        return _This;
    }

    internal unsafe static void oma(std.uc* _This)
    {
        // Forwards to oqd with the same address viewed as std.ua.
        oqd((std.ua*)_This);
    }

    internal unsafe static void omh(std.adr* _This)
    {
    }

    internal unsafe static void oml(std.ads* _This)
    {
    }

    internal unsafe static void omp(std.adt* _This)
    {
    }

    internal unsafe static void omu(std.adu* _This)
    {
    }

    internal unsafe static void omx(std.adv* _This)
    {
    }

    internal unsafe static void onb(std.adw* _This)
    {
    }

    internal unsafe static void ong(std.adx* _This)
    {
        // Forwards to oub with the same address viewed as std.ady.
        oub((std.ady*)_This);
    }

    internal unsafe static void oni(std.adz* _This)
    {
        // Forwards to ouc with the same address viewed as std.aea.
        ouc((std.aea*)_This);
    }

    internal unsafe static CM.OutputType* onk(CM.OutputType* _Val)
    {
        return _Val;
    }

    internal unsafe static void onn(std.aec* _This)
    {
        // Forwards to oud with the same address viewed as std.aed.
        oud((std.aed*)_This);
    }

    internal unsafe static CM.PiketWall** onp(CM.PiketWall** _Val)
    {
        return _Val;
    }

    internal unsafe static int* ons(std.sn* _Val)
    {
        // Reinterprets the std.sn address as an int pointer; nothing is read.
        return (int*)_Val;
    }

    internal unsafe static void onv(std.aei* _This)
    {
        // Forwards to ouf with the same address viewed as std.aej.
        ouf((std.aej*)_This);
    }

    internal unsafe static CM.Piket** onx(CM.Piket** _Val)
    {
        return _Val;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool NotEquals(std.rm* _This, std.rm* _Right)
    {
        // Compares the first 8 bytes of both iterators. Two iterators therefore differ exactly
        // when they hold different positions.
        return *(long*)_This != *(long*)_Right;
    }

    internal unsafe static wykobi.uh* Dereference(std.rm* _This)
    {
        // Reads the stored position and returns it as a wykobi.uh pointer; the element itself is
        // not touched.
        return (wykobi.uh*)(*(long*)_This);
    }

    internal unsafe static std.wb* oos(std.wb* _This)
    {
        return _This;
    }

    internal unsafe static std.wd* oov(std.wd* _This)
    {
        return _This;
    }

    internal unsafe static void oow(std.fs* _This, CM.OutputLine* _First, CM.OutputLine* _Last)
    {
    }

    /// <summary>
    /// Returns the same bound that GetSizeOfN56 checks for 56-byte units. The value is constant and does not
    /// depend on _This.
    /// </summary>
    internal unsafe static ulong MaxSize(std.fs* _This)
    {
        return 329406144173384850L;
    }

    internal unsafe static void opb(std.fr* _This, CM.OutputPoly* _First, CM.OutputPoly* _Last)
    {
    }

    internal unsafe static ulong MaxSize(std.fr* _This)
    {
        // A fixed count limit for std.fr; _This is not read.
        return 153722867280912930L;
    }

    internal unsafe static void opg(std.tc* _This, std.tn* _First, std.tn* _Last)
    {
    }

    internal unsafe static ulong MaxSize(std.tc* _This)
    {
        // A fixed count limit for std.tc, independent of _This.
        return 922337203685477580L;
    }

    internal unsafe static void opl(std.sz* _This, std.ts* _First, std.ts* _Last)
    {
    }

    internal unsafe static std.ts* Allocate(std.we* _This, ulong _Count)
    {
        // 2305843009213693951 is 2^61 - 1, so the count times 8 cannot wrap. Larger counts go to
        // lfd first.
        if (_Count > 2305843009213693951L)
        {
            lfd();
        }

        ulong num = _Count * 8;
        void* result;
        // Zero bytes give null with no allocator call. Requests of 4096 bytes or more go to lxy
        // and smaller ones to @new. Example: 511 elements are 4088 bytes and use @new, while 512
        // elements are 4096 bytes and use lxy.
        if (num == 0L)
        {
            result = null;
        }
        else if (num >= 4096)
        {
            result = lxy(num);
        }
        else
        {
            result = @new(num);
        }

        return (std.ts*)result;
    }

    internal unsafe static std.aen* opq(std.aae* _This)
    {
        // Reinterprets the std.aae address as std.aen at the same location.
        return (std.aen*)_This;
    }

    internal unsafe static std.aeo* opr(std.acv* _This)
    {
        return (std.aeo*)_This;
    }

    internal unsafe static ulong Hash(std.aep* _This, CM.PiketWall** _Keyval)
    {
        // Uses pid, the same hash as the std.wi overload, so both containers place a given wall
        // key alike.
        return pid(_Keyval);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool AreEqual(std.aeo* _This, CM.PiketWall** _Left, CM.PiketWall** _Right)
    {
        // True only when both slots hold the same address; the walls themselves are not compared.
        return *_Left == *_Right;
    }

    internal unsafe static std.aer* opv(std.aaf* _This)
    {
        return (std.aer*)_This;
    }

    internal unsafe static std.aes* opw(std.acw* _This)
    {
        return (std.aes*)_This;
    }

    internal unsafe static ulong Hash(std.aet* _This, CM.Piket** _Keyval)
    {
        // Uses pie, the same as the std.wk overload.
        return pie(_Keyval);
    }

    /// <summary>
    /// Stations are compared by address, the same way as in the CM.PiketWall AreEqual.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool AreEqual(std.aes* _This, CM.Piket** _Left, CM.Piket** _Right)
    {
        return *_Left == *_Right;
    }

    internal unsafe static void SeekTo(std.ra* _This, CM.Piket** _It)
    {
        *(long*)_This = (long)_It;
    }

    internal unsafe static std.aeu* oqb(std.ua* _This)
    {
        return (std.aeu*)_This;
    }

    internal unsafe static void oqd(std.ua* _This)
    {
        // Passes the same address to phw twice, once viewed as std.vj and once as std.aeu.
        phw((std.vj*)_This, (std.aeu*)_This);
    }

    /// <summary>
    /// Same single-field layout as SeekTo, here for walls.
    /// </summary>
    internal unsafe static void SeekTo(std.ub* _This, CM.PiketWall* _It)
    {
        *(long*)_This = (long)_It;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool Less(std.wn* _This, CM.PiketWall** _Left, CM.PiketWall** _Right)
    {
        // Orders keys by their address read as an unsigned 64-bit number. This agrees with the
        // address-based AreEqual: neither key is less than the other only when the addresses are
        // equal.
        return *(ulong*)_Left < *(ulong*)_Right;
    }

    internal unsafe static std.vl* umw(std.ud* _This)
    {
        // Reinterprets the std.ud address as std.vl; no bytes change.
        return (std.vl*)_This;
    }

    internal unsafe static std.wn* oqh(std.ud* _This)
    {
        return (std.wn*)_This;
    }

    internal unsafe static std.wm* oqj(std.wm* _This)
    {
        return _This;
    }

    /// <summary>
    /// This is the same allocation pattern as the std.ts Allocate, but for 4-byte floats. Zero floats return null
    /// without allocating.
    /// </summary>
    internal unsafe static float* Allocate(std.uf* _This, ulong _Count)
    {
        // 4611686018427387903 is 2^62 - 1, and times 4 it is 2^64 - 4. With 4-byte floats, 1023
        // floats (4092 bytes) use @new, while 1024 floats (4096 bytes) go to lxy.
        if (_Count > 4611686018427387903L)
        {
            lfd();
        }

        ulong num = _Count * 4;
        void* result;
        if (num == 0L)
        {
            result = null;
        }
        else if (num >= 4096)
        {
            result = lxy(num);
        }
        else
        {
            result = @new(num);
        }

        return (float*)result;
    }

    internal unsafe static void oql(wykobi.sp* _This, ulong amount)
    {
        // Forwards to ovk with the same address viewed as std.uk and the amount unchanged.
        ovk((std.uk*)_This, amount);
    }

    internal unsafe static void oqm(wykobi.sp* _This, wykobi.uh* value)
    {
        // Forwards the value to pig on the same address viewed as std.uk.
        pig((std.uk*)_This, value);
    }

    internal unsafe static void oqo(std.uj* _This, Ogre.Vector3* _First, Ogre.Vector3* _Last)
    {
    }

    internal unsafe static ulong MaxSize(std.uj* _This)
    {
        // A fixed count limit for std.uj; _This is not read.
        return 1537228672809129301L;
    }

    internal unsafe static void oqt(std.uk* _This, wykobi.uh* _First, wykobi.uh* _Last)
    {
    }

    /// <summary>
    /// This is the same allocation pattern as the std.ts Allocate, for 8-byte wykobi.uh elements. The same count
    /// limit applies, and the switch to lxy happens at 512 elements.
    /// </summary>
    internal unsafe static wykobi.uh* Allocate(std.wo* _This, ulong _Count)
    {
        // Counts above 2^61 - 1 go to lfd, so the multiplication by 8 below cannot wrap.
        if (_Count > 2305843009213693951L)
        {
            lfd();
        }

        ulong num = _Count * 8;
        void* result;
        // Zero elements give null, with neither lxy nor @new called.
        if (num == 0L)
        {
            result = null;
        }
        else if (num >= 4096)
        {
            result = lxy(num);
        }
        else
        {
            result = @new(num);
        }

        return (wykobi.uh*)result;
    }

    internal unsafe static void oqz(std.sy* _This, CM.WallTriangle* _First, CM.WallTriangle* _Last)
    {
    }

    internal unsafe static ulong MaxSize(std.sy* _This)
    {
        // A fixed count limit for std.sy, independent of _This.
        return 230584300921369395L;
    }

    internal unsafe static void SeekTo(std.uo* _This, CM.Piket** _It)
    {
        *(long*)_This = (long)_It;
    }
}
