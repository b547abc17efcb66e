/*
 * Provides raw-memory helpers for container-like structures, each working on plain addresses
 * rather than managed objects. Iterators keep a single 64-bit address in their first 8 bytes.
 * Construct, compare, step and dereference helpers all read or write that slot, with fixed byte
 * offsets. Allocate routines cap the element count, multiply it by a fixed element size, and then
 * pick null, lxy or @new by byte total. Tidy and Deallocate release the blocks those routines hand
 * out. The many one-line casts and identity methods reinterpret or pass through the same address
 * without reading or writing any bytes.
 */
using Ogre;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using CM;
using std;


internal partial class Module1
{
	/// <summary>
	/// Allocator construction copies nothing from _Al: the result is the destination itself, so no
	/// allocator state moves between the two.
	/// </summary>
	internal unsafe static wo* ConstructAllocator(wo* a, wo* _Al)
	{
		return a;
	}

	/// <summary>
	/// Reinterprets the same address as a wq*; no bytes are touched, so the result aliases a. Most
	/// of the other one-line cast methods here follow this same pattern.
	/// </summary>
	internal unsafe static wq* msi(sy* a)
	{
		return (wq*)a;
	}

	/// <summary>
	/// Stepping back moves the stored address down 8 bytes per element, so _Off = 2 subtracts 16. A
	/// negative _Off moves forward instead.
	/// </summary>
	internal unsafe static qt* SubtractAssign(qt* a, long _Off)
	{
		*(long*)a += _Off * -8;
		return a;
	}

	/// <summary>
	/// Mirror of SubtractAssign: _Off = 3 adds 24 bytes to the stored address. Nothing here checks
	/// range, so the caller must keep the result inside the sequence the iterator came from.
	/// </summary>
	internal unsafe static qt* AddAssign(qt* a, long _Off)
	{
		*(long*)a += _Off * 8;
		return a;
	}

	/// <summary>
	/// Two iterators are equal exactly when their stored addresses match; the elements they point
	/// to are never compared.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool AreEqual(uo* a, uo* _Right)
	{
		return *(long*)a == *(long*)_Right;
	}

	/// <summary>
	/// Only the element address is stored. _Pvector is not kept, so the iterator holds no link back
	/// to its container.
	/// </summary>
	internal unsafe static uo* ConstructIterator(uo* a, Piket** _Parg, _Container_base0* _Pvector)
	{
		*(long*)a = (long)_Parg;
		return a;
	}

	internal unsafe static up* msr(so* a)
	{
		return (up*)a;
	}

	internal unsafe static up* una(so* a)
	{
		return (up*)a;
	}

	/// <summary>
	/// Performs no work on the range [A_0, A_1); no element is visited or released.
	/// </summary>
	internal unsafe static void Destroy(so* a, Piket** A_0, Piket** A_1)
	{
	}

	internal unsafe static up* ConstructAllocator(up* a, up* _Al)
	{
		return a;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool AreEqual(qq* a, qq* _Right)
	{
		return *(long*)a == *(long*)_Right;
	}

	/// <summary>
	/// Each call advances the stored address by 12 bytes. For example, three increments from
	/// address 1000 give 1036, the stride between the Wall items this iterator walks.
	/// </summary>
	internal unsafe static qq* Increment(qq* a)
	{
		*(long*)a += 12;
		return a;
	}

	internal unsafe static qq* ConstructIterator(qq* a, Wall* _Parg, _Container_base0* _Pvector)
	{
		*(long*)a = (long)_Parg;
		return a;
	}

	/// <summary>
	/// List-style iterators keep only the node address; _Plist is not stored.
	/// </summary>
	internal unsafe static ws* ConstructIterator(ws* a, vn* _Pnode, vo* _Plist)
	{
		*(long*)a = (long)_Pnode;
		return a;
	}

	internal unsafe static wt* msy(sm* a)
	{
		return (wt*)a;
	}

	/// <summary>
	/// The object's first 8 bytes hold the address of a 24-byte block. njl receives that address
	/// first, while the block is still live, and only then is the block freed. Swapping the two
	/// calls would hand njl released memory.
	/// </summary>
	internal unsafe static void Tidy(sl* a)
	{
		njl((yi*)a, *(long*)a);
		delete((void*)*(long*)a, 24uL);
	}

	internal unsafe static wu* mtc(ur* a)
	{
		return (wu*)a;
	}

	internal unsafe static wv* mtd(ur* a)
	{
		return (wv*)a;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool AreEqual(us* a, us* _Right)
	{
		return *(long*)a == *(long*)_Right;
	}

	internal unsafe static rk* ConstructIterator(rk* a, vp* _Pnode, vq* _Plist)
	{
		*(long*)a = (long)_Pnode;
		return a;
	}

	/// <summary>
	/// Returns one fixed constant and never reads a, so the limit does not depend on the
	/// container's contents.
	/// </summary>
	internal unsafe static ulong MaxSize(fu* a)
	{
		return 329406144173384850uL;
	}

	/// <summary>
	/// Follows the stored node address and steps 16 bytes into the node. For example, a node at
	/// 0x1000 yields 0x1010.
	/// </summary>
	internal unsafe static ut* Dereference(si* a)
	{
		return (ut*)(*(long*)a + 16);
	}

	[return: MarshalAs(UnmanagedType.U1)]
	internal unsafe static bool AreEqual(sj* a, sj* _Right)
	{
		return *(long*)a == *(long*)_Right;
	}

	internal unsafe static ut* Dereference(sj* a)
	{
		// This is the same offset of 16 bytes into the referenced node as in the ut* Dereference.
		return (ut*)(*(long*)a + 16);
	}

	/// <summary>
	/// Same teardown order as Tidy(sl*): njs sees the 24-byte block before it is freed.
	/// </summary>
	internal unsafe static void Tidy(ux* a)
	{
		njs((yn*)a, *(long*)a);
		delete((void*)*(long*)a, 24uL);
	}

	internal unsafe static uy* ConstructAllocator(uy* a, uy* _Al)
	{
		return a;
	}

	internal unsafe static void mtw(jv* a, ja* _Ptr)
	{
	}

	internal unsafe static jv* mtx(fx* a)
	{
		return (jv*)a;
	}

	internal unsafe static wz* mty(fx* a)
	{
		return (wz*)a;
	}

	/// <summary>
	/// Same pattern again: lvd runs on the stored block, then its 24 bytes are released.
	/// </summary>
	internal unsafe static void Tidy(jx* a)
	{
		lvd((jy*)a, *(long*)a);
		delete((void*)*(long*)a, 24uL);
	}

	internal unsafe static xa* mud(xa* a)
	{
		return a;
	}

	internal unsafe static xb* muh(xb* a)
	{
		return a;
	}

	internal unsafe static xc* mul(xc* a)
	{
		return a;
	}

	/// <summary>
	/// Writes 0 into the first 4 bytes of a as a float and returns a. The two local tag values have
	/// no effect on the result.
	/// </summary>
	internal unsafe static lt* mum(lt* a)
	{
		_Zero_then_variadic_args_t spp = default(_Zero_then_variadic_args_t);
		_Zero_then_variadic_args_t __unnamed = default(_Zero_then_variadic_args_t);
		spp = __unnamed;
		*(float*)a = 0f;
		return a;
	}

	internal unsafe static void mun(xd* a, xe* _Ptr)
	{
	}

	internal unsafe static xd* muo(uz* a)
	{
		return (xd*)a;
	}

	internal unsafe static xf* mup(uz* a)
	{
		return (xf*)a;
	}

	internal unsafe static xh* mur(va* a)
	{
		return (xh*)a;
	}

	internal unsafe static vs* muu(vb* a)
	{
		return (vs*)a;
	}

	internal unsafe static vs* unj(vb* a)
	{
		return (vs*)a;
	}

	internal unsafe static xi* muv(vb* a)
	{
		return (xi*)a;
	}

	/// <summary>
	/// Copies the 8-byte address from a into b, so b ends up at the same position. b is returned,
	/// which lets the call serve as an expression.
	/// </summary>
	internal unsafe static sj* mvb(ve* a, sj* b)
	{
		*(long*)b = *(long*)a;
		return b;
	}

	/// <summary>
	/// Same copy as the sj* overload, but the destination is typed si*.
	/// </summary>
	internal unsafe static si* mvb(ve* a, si* b)
	{
		*(long*)b = *(long*)a;
		return b;
	}

	internal unsafe static xk* mvd(xk* a)
	{
		return a;
	}

	/// <summary>
	/// Same as mum: only the leading float is set to 0, and the tag locals do not change the
	/// outcome.
	/// </summary>
	internal unsafe static wx* mve(wx* a)
	{
		_Zero_then_variadic_args_t spp = default(_Zero_then_variadic_args_t);
		_Zero_then_variadic_args_t __unnamed = default(_Zero_then_variadic_args_t);
		spp = __unnamed;
		*(float*)a = 0f;
		return a;
	}

	internal unsafe static ic* mvh(gd* a)
	{
		return (ic*)a;
	}

	internal unsafe static ie* mvj(ge* a)
	{
		return (ie*)a;
	}

	/// <summary>
	/// The hash value comes entirely from nkq applied to the key; this method adds nothing to it.
	/// </summary>
	internal unsafe static ulong mvn(int* _Keyval)
	{
		return nkq(_Keyval);
	}

	/// <summary>
	/// Assignment-style members like this one return the destination and read nothing from A_0, so
	/// "assigning" one allocator to another changes no bytes.
	/// </summary>
	[SpecialName]
	internal unsafe static we* mvq(we* a, we* A_0)
	{
		return a;
	}

	[SpecialName]
	internal unsafe static wo* mvr(wo* a, wo* A_0)
	{
		return a;
	}

	[SpecialName]
	internal unsafe static up* mky(up* a, up* A_0)
	{
		return a;
	}

	[SpecialName]
	internal unsafe static uy* mmu(uy* a, uy* A_0)
	{
		return a;
	}

	/// <summary>
	/// Stores the node address A_0 as the iterator's position; A_1 is accepted but not kept.
	/// </summary>
	internal unsafe static sj* mdc(sj* a, xl* A_0, xm* A_1)
	{
		*(long*)a = (long)A_0;
		return a;
	}

	internal unsafe static si* mdb(si* a, xl* A_0, xm* A_1)
	{
		*(long*)a = (long)A_0;
		return a;
	}

	/// <summary>
	/// The referenced value starts 28 bytes past the stored address. This differs from the 16-byte
	/// offset used by the ut* Dereference methods.
	/// </summary>
	internal unsafe static th* Dereference(ti* a)
	{
		return (th*)(*(long*)a + 28);
	}

	internal unsafe static wb* mvw(xn* a)
	{
		return (wb*)a;
	}

	/// <summary>
	/// nkt runs on the same address viewed as wb*, and its returned pointer then overwrites a's
	/// first 8 bytes. The call finishes before the store, so nkt still sees the old contents.
	/// </summary>
	internal unsafe static void mvx(tk* a)
	{
		*(long*)a = (long)nkt((wb*)a);
	}

	internal unsafe static wd* mvy(xo* a)
	{
		return (wd*)a;
	}

	/// <summary>
	/// Same overwrite pattern as mvx, with nku supplying the new first 8 bytes.
	/// </summary>
	internal unsafe static void mvz(tl* a)
	{
		*(long*)a = (long)nku((wd*)a);
	}

	internal unsafe static xp* mwa(tc* a)
	{
		return (xp*)a;
	}

	internal unsafe static uy* mwc(xq* a)
	{
		return (uy*)a;
	}

	internal unsafe static uy* unq(xq* a)
	{
		return (uy*)a;
	}

	internal unsafe static we* mwd(xr* a)
	{
		return (we*)a;
	}

	internal unsafe static we* unr(xr* a)
	{
		return (we*)a;
	}

	internal unsafe static wh* mwf(xs* a)
	{
		return (wh*)a;
	}

	internal unsafe static xu* mwh(xt* a)
	{
		return (xu*)a;
	}

	internal unsafe static float* mwl(sx* a)
	{
		return (float*)a;
	}

	internal unsafe static xv* mwm(tu* a)
	{
		return (xv*)a;
	}

	/// <summary>
	/// Copies a's stored address into b and returns b, so both now refer to the same position.
	/// </summary>
	internal unsafe static ri* mwn(tu* a, ri* b)
	{
		*(long*)b = *(long*)a;
		return b;
	}

	internal unsafe static xy* mwq(xx* a)
	{
		return (xy*)a;
	}

	internal unsafe static float* mwu(sv* a)
	{
		return (float*)a;
	}

	internal unsafe static xz* mwv(tw* a)
	{
		return (xz*)a;
	}

	internal unsafe static rj* mww(tw* a, rj* b)
	{
		*(long*)b = *(long*)a;
		return b;
	}

	internal unsafe static void mwz(ra* a, ra* _Right)
	{
	}

	/// <summary>
	/// Payload offset here is 32 bytes from the stored address.
	/// </summary>
	internal unsafe static tx* Dereference(ss* a)
	{
		return (tx*)(*(long*)a + 32);
	}

	internal unsafe static void mxd(ub* a, ub* _Right)
	{
	}

	internal unsafe static wm* mxe(yb* a)
	{
		return (wm*)a;
	}

	/// <summary>
	/// Stores nld's result over the first 8 bytes of a, using the same address viewed as wm*.
	/// </summary>
	internal unsafe static void mxf(ud* a)
	{
		*(long*)a = (long)nld((wm*)a);
	}

	internal unsafe static uf* mxg(ue* a)
	{
		return (uf*)a;
	}

	internal unsafe static yc* mxi(uj* a)
	{
		return (yc*)a;
	}

	internal unsafe static wo* mxk(yd* a)
	{
		return (wo*)a;
	}

	internal unsafe static wo* umy(uk* a)
	{
		return (wo*)a;
	}

	internal unsafe static wq* mxm(ye* a)
	{
		return (wq*)a;
	}

	internal unsafe static yf* mxo(um* a)
	{
		return (yf*)a;
	}

	internal unsafe static void mxq(uo* a, uo* _Right)
	{
	}

	/// <summary>
	/// Same 8-bytes-per-element stepping as the qt* overloads: _Off = -1 moves forward by 8.
	/// </summary>
	internal unsafe static uo* SubtractAssign(uo* a, long _Off)
	{
		*(long*)a += _Off * -8;
		return a;
	}

	internal unsafe static uo* AddAssign(uo* a, long _Off)
	{
		*(long*)a += _Off * 8;
		return a;
	}

	internal unsafe static up* mxt(yg* a)
	{
		return (up*)a;
	}

	internal unsafe static up* uof(yg* a)
	{
		return (up*)a;
	}

	internal unsafe static void mxv(qq* a, qq* _Right)
	{
	}

	internal unsafe static wt* mxw(yh* a)
	{
		return (wt*)a;
	}

	/// <summary>
	/// The allocator shares its address with the container: the pointer returned is a itself,
	/// retyped.
	/// </summary>
	internal unsafe static yi* GetAllocator(sl* a)
	{
		return (yi*)a;
	}

	internal unsafe static vn* Allocate(yi* _0, ulong _Count)
	{
		if (_Count > 768614336404564650uL)
		{
			lfd();
		}
		ulong num = _Count * 24;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (vn*)result;
	}

	internal unsafe static wv* mya(yj* a)
	{
		return (wv*)a;
	}

	/// <summary>
	/// Overwrites a's first 8 bytes with nle's result for the same address seen as wv*.
	/// </summary>
	internal unsafe static void myb(ur* a)
	{
		*(long*)a = (long)nle((wv*)a);
	}

	internal unsafe static hz* ulh(fu* a)
	{
		return (hz*)a;
	}

	/// <summary>
	/// Ignores its argument and returns the same constant as MaxSize(fu*).
	/// </summary>
	internal unsafe static ulong MaxSize(hz* _0)
	{
		return 329406144173384850uL;
	}

	/// <summary>
	/// Only _Pnode is recorded; _Plist is ignored.
	/// </summary>
	internal unsafe static uu* mmi(uu* a, xl* _Pnode, xm* _Plist)
	{
		*(long*)a = (long)_Pnode;
		return a;
	}

	internal unsafe static ym* myd(yl* a)
	{
		return (ym*)a;
	}

	internal unsafe static float* myh(sh* a)
	{
		return (float*)a;
	}

	internal unsafe static void myj(vq* a)
	{
	}

	internal unsafe static yn* myk(ux* a)
	{
		return (yn*)a;
	}

	/// <summary>
	/// Copies the stored address into b, giving b the same position as a.
	/// </summary>
	internal unsafe static ro* myl(ux* a, ro* b)
	{
		*(long*)b = *(long*)a;
		return b;
	}

	internal unsafe static vp* Allocate(yn* _0, ulong _Count)
	{
		// The same bound as the std.vn Allocate: counts above 768614336404564650 would overflow 64 bits once
		// multiplied by 24.
		if (_Count > 768614336404564650uL)
		{
			lfd();
		}
		// Continuing the 24-byte case: a count of 171 gives 4104 bytes and takes lxy, while 170
		// gives 4080 bytes and takes @new.
		ulong num = _Count * 24;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (vp*)result;
	}

	internal unsafe static int* myo(int* _Val)
	{
		return _Val;
	}

	internal unsafe static wz* myq(yp* a)
	{
		return (wz*)a;
	}

	/// <summary>
	/// nlh computes the replacement for a's first 8 bytes from the same address typed wz*.
	/// </summary>
	internal unsafe static void myr(fx* a)
	{
		*(long*)a = (long)nlh((wz*)a);
	}

	internal unsafe static float* ulr(jb* a)
	{
		return (float*)a;
	}

	internal unsafe static float* uls(jd* a)
	{
		return (float*)a;
	}

	internal unsafe static float* ult(jf* a)
	{
		return (float*)a;
	}

	internal unsafe static xf* myy(yq* a)
	{
		return (xf*)a;
	}

	/// <summary>
	/// Same overwrite pattern, using nll on the address viewed as xf*.
	/// </summary>
	internal unsafe static void myz(uz* a)
	{
		*(long*)a = (long)nll((xf*)a);
	}

	internal unsafe static xh* mza(yr* a)
	{
		return (xh*)a;
	}

	internal unsafe static xi* mzc(ys* a)
	{
		return (xi*)a;
	}

	/// <summary>
	/// Same overwrite pattern, using nlm on the address viewed as xi*.
	/// </summary>
	internal unsafe static void mzd(vb* a)
	{
		*(long*)a = (long)nlm((xi*)a);
	}

	internal unsafe static yu* mze(yt* a)
	{
		return (yu*)a;
	}

	internal unsafe static float* mzi(sg* a)
	{
		return (float*)a;
	}

	internal unsafe static yv* mzj(ve* a)
	{
		return (yv*)a;
	}

	internal unsafe static rl* mzk(ve* a, rl* b)
	{
		*(long*)b = *(long*)a;
		return b;
	}

	internal unsafe static ia* mzn(gb* a)
	{
		return (ia*)a;
	}

	internal unsafe static ib* mzp(gc* a)
	{
		return (ib*)a;
	}

	internal unsafe static ic* mzr(iq* a)
	{
		return (ic*)a;
	}

	internal unsafe static ie* mzt(ir* a)
	{
		return (ie*)a;
	}

	internal unsafe static ih* mzv(gf* a)
	{
		return (ih*)a;
	}

	/// <summary>
	/// Stores A_0 as the position; A_1 is not kept.
	/// </summary>
	internal unsafe static ri* mzx(ri* a, yx* A_0, yy* A_1)
	{
		*(long*)a = (long)A_0;
		return a;
	}

	internal unsafe static rj* mzy(rj* a, yz* A_0, za* A_1)
	{
		*(long*)a = (long)A_0;
		return a;
	}

	internal unsafe static ro* mzz(ro* a, vp* A_0, vq* A_1)
	{
		*(long*)a = (long)A_0;
		return a;
	}

	internal unsafe static rl* naa(rl* a, xl* A_0, xm* A_1)
	{
		*(long*)a = (long)A_0;
		return a;
	}

	internal unsafe static zb* ConstructIterator(zb* a, yz* _Pnode, za* _Plist)
	{
		*(long*)a = (long)_Pnode;
		return a;
	}

	internal unsafe static zc* ConstructIterator(zc* a, yx* _Pnode, yy* _Plist)
	{
		*(long*)a = (long)_Pnode;
		return a;
	}

	internal unsafe static xp* nad(zd* a)
	{
		return (xp*)a;
	}

	internal unsafe static ri* Allocate(xu* _0, ulong _Count)
	{
		if (_Count > 2305843009213693951uL)
		{
			lfd();
		}
		ulong num = _Count * 8;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (ri*)result;
	}

	internal unsafe static xv* nag(ze* a)
	{
		return (xv*)a;
	}

	internal unsafe static float* nai(wi* a)
	{
		return (float*)a;
	}

	internal unsafe static rj* Allocate(xy* _0, ulong _Count)
	{
		if (_Count > 2305843009213693951uL)
		{
			lfd();
		}
		ulong num = _Count * 8;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (rj*)result;
	}

	internal unsafe static xz* nal(zf* a)
	{
		return (xz*)a;
	}

	internal unsafe static float* nan(wk* a)
	{
		return (float*)a;
	}

	internal unsafe static uf* naq(zg* a)
	{
		return (uf*)a;
	}

	internal unsafe static yc* nar(zh* a)
	{
		return (yc*)a;
	}

	internal unsafe static wo* uoc(yd* a)
	{
		return (wo*)a;
	}

	internal unsafe static yf* nas(zi* a)
	{
		return (yf*)a;
	}

	internal unsafe static void nat(uo* a, long _Off)
	{
	}

	internal unsafe static yi* nau(zj* a)
	{
		return (yi*)a;
	}

	internal unsafe static hz* ulk(im* a)
	{
		return (hz*)a;
	}

	/// <summary>
	/// Again 8 bytes per element with the same cap and the same 4096-byte switch.
	/// </summary>
	internal unsafe static rk* Allocate(ym* _0, ulong _Count)
	{
		if (_Count > 2305843009213693951uL)
		{
			lfd();
		}
		ulong num = _Count * 8;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (rk*)result;
	}

	internal unsafe static yn* nax(zk* a)
	{
		return (yn*)a;
	}

	internal unsafe static float* ulx(lt* a)
	{
		return (float*)a;
	}

	internal unsafe static rl* Allocate(yu* _0, ulong _Count)
	{
		if (_Count > 2305843009213693951uL)
		{
			lfd();
		}
		ulong num = _Count * 8;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (rl*)result;
	}

	internal unsafe static yv* nbd(zl* a)
	{
		return (yv*)a;
	}

	internal unsafe static float* nbf(wx* a)
	{
		return (float*)a;
	}

	internal unsafe static ia* nbg(io* a)
	{
		return (ia*)a;
	}

	internal unsafe static ib* nbh(ip* a)
	{
		return (ib*)a;
	}

	internal unsafe static ih* nbi(it* a)
	{
		return (ih*)a;
	}

	internal unsafe static yx* Allocate(xv* _0, ulong _Count)
	{
		if (_Count > 461168601842738790uL)
		{
			lfd();
		}
		ulong num = _Count * 40;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (yx*)result;
	}

	internal unsafe static yz* Allocate(xz* _0, ulong _Count)
	{
		if (_Count > 384307168202282325uL)
		{
			lfd();
		}
		ulong num = _Count * 48;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (yz*)result;
	}

	internal unsafe static xl* Allocate(yv* _0, ulong _Count)
	{
		if (_Count > 65881228834676970uL)
		{
			lfd();
		}
		ulong num = _Count * 280;
		void* result;
		if (num == 0)
		{
			result = null;
		}
		else if (num >= 4096)
		{
			result = (void*)lxy(num);
		}
		else
		{
			result = (void*)@new(num);
		}
		return (xl*)result;
	}

	/// <summary>
	/// _Right is returned only when it is strictly smaller. Ties return _Left, and so does a NaN in
	/// either operand, because the comparison is then false.
	/// </summary>
	internal unsafe static float* Min(float* _Left, float* _Right)
	{
		if (*_Right < *_Left)
		{
			return _Right;
		}
		return _Left;
	}

	/// <summary>
	/// _Right is returned only when _Left is strictly smaller, so ties and NaN comparisons return
	/// _Left.
	/// </summary>
	internal unsafe static float* Max(float* _Left, float* _Right)
	{
		if (*_Left < *_Right)
		{
			return _Right;
		}
		return _Left;
	}

	/// <summary>
	/// Reads the Wall address out of the iterator's stored slot without dereferencing it.
	/// </summary>
	internal unsafe static Wall* nbt(qq* _It)
	{
		return (Wall*)(*(long*)_It);
	}

	/// <summary>
	/// nza does the work on a, viewed as sg*, with b as its output. b is returned so the caller
	/// gets the filled result.
	/// </summary>
	internal unsafe static zn* nbv(sb* a, zn* b, sn* _Val)
	{
		nza((sg*)a, b, _Val);
		return b;
	}

	/// <summary>
	/// Ties go to _Left. For example, with both values 5 the _Left pointer comes back.
	/// </summary>
	internal unsafe static int* Min(int* _Left, int* _Right)
	{
		if (*_Right >= *_Left)
		{
			return _Left;
		}
		return _Right;
	}

	/// <summary>
	/// Ties go to _Left here too, since the &gt;= check favours it.
	/// </summary>
	internal unsafe static int* Max(int* _Left, int* _Right)
	{
		if (*_Left >= *_Right)
		{
			return _Left;
		}
		return _Right;
	}

	internal unsafe static Piket** nca(qt* _It)
	{
		return (Piket**)(*(long*)_It);
	}

	internal unsafe static Piket** ncb(qt* _It)
	{
		return (Piket**)(*(long*)_It);
	}

	internal unsafe static PiketWall* ncl(qv* _It)
	{
		return (PiketWall*)(*(long*)_It);
	}

	internal unsafe static PiketWall* ncm(qv* _It)
	{
		return (PiketWall*)(*(long*)_It);
	}

	/// <summary>
	/// Compares the addresses stored in the two slots as unsigned 64-bit values, not the Piket
	/// objects they lead to. Equal addresses return _Left.
	/// </summary>
	internal unsafe static Piket** Min(Piket** _Left, Piket** _Right)
	{
		if ((ulong)*(long*)_Right >= (ulong)*(long*)_Left)
		{
			return _Left;
		}
		return _Right;
	}

	/// <summary>
	/// Same unsigned address comparison; equal addresses return _Left.
	/// </summary>
	internal unsafe static Piket** Max(Piket** _Left, Piket** _Right)
	{
		if ((ulong)*(long*)_Left >= (ulong)*(long*)_Right)
		{
			return _Left;
		}
		return _Right;
	}

	internal unsafe static Piket** ncs(qz* _It)
	{
		return (Piket**)(*(long*)_It);
	}

	internal unsafe static Piket** nct(qz* _It)
	{
		return (Piket**)(*(long*)_It);
	}

	internal unsafe static Piket** ncv(ra* _It)
	{
		return (Piket**)(*(long*)_It);
	}

	internal unsafe static Piket** ncw(ra* _It)
	{
		return (Piket**)(*(long*)_It);
	}

	internal unsafe static WallTriangle* ncz(rf* _It)
	{
		return (WallTriangle*)(*(long*)_It);
	}

	/// <summary>
	/// Forwards to nst with both operands retyped as tk*; no extra work happens here.
	/// </summary>
	internal unsafe static void ndh(tf* _Left, tf* _Right)
	{
		nst((tk*)_Left, (tk*)_Right);
	}

	/// <summary>
	/// Gives a the same position as _It by copying its 8-byte address.
	/// </summary>
	internal unsafe static ro* ndj(ro* a, rh* _It)
	{
		*(long*)a = *(long*)_It;
		return a;
	}

	internal unsafe static tn* ndu(tn* _Arg)
	{
		return _Arg;
	}

	internal unsafe static uy* ndx(uy* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// The old value is read before the overwrite. For example, if *_Val holds P and *_New_val
	/// holds Q, the call returns P and leaves Q in *_Val. *_New_val itself is not changed.
	/// </summary>
	internal unsafe static int* Exchange(int** _Val, void** _New_val)
	{
		long result = *(long*)_Val;
		*(long*)_Val = *(long*)_New_val;
		return (int*)result;
	}

	internal unsafe static ts* ned(ts* _Arg)
	{
		return _Arg;
	}

	internal unsafe static we* nef(we* _Arg)
	{
		return _Arg;
	}

	internal unsafe static ts* Exchange(ts** _Val, void** _New_val)
	{
		long result = *(long*)_Val;
		*(long*)_Val = *(long*)_New_val;
		return (ts*)result;
	}

	internal unsafe static ta* nel(ta* _Val)
	{
		return _Val;
	}

	internal unsafe static void nem(wh* _Left, wh* _Right)
	{
	}

	internal unsafe static wykobi.uh* nex(wykobi.uh* _Arg)
	{
		return _Arg;
	}

	internal unsafe static zw* nfc(zw* _Val)
	{
		return _Val;
	}

	/// <summary>
	/// Forward returns its argument unchanged; no copy or move of the WallTriangle takes place.
	/// </summary>
	internal unsafe static WallTriangle* Forward(WallTriangle* _Arg)
	{
		return _Arg;
	}

	internal unsafe static wq* nff(wq* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Same read-then-overwrite order as the int* Exchange, returning the previous WallTriangle
	/// address.
	/// </summary>
	internal unsafe static WallTriangle* Exchange(WallTriangle** _Val, void** _New_val)
	{
		long result = *(long*)_Val;
		*(long*)_Val = *(long*)_New_val;
		return (WallTriangle*)result;
	}

	internal unsafe static zx* nfj(zx* _Val)
	{
		return _Val;
	}

	internal unsafe static Piket** nfk(Piket** _Ptr)
	{
		return _Ptr;
	}

	internal unsafe static void nfl(up* _0, Piket** _Ptr)
	{
	}

	internal unsafe static up* nfn(up* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Exchange for a Piket** slot: it returns the previous pointer and stores the new one.
	/// </summary>
	internal unsafe static Piket** nfo(Piket*** _Val, void** _New_val)
	{
		long result = *(long*)_Val;
		*(long*)_Val = *(long*)_New_val;
		return (Piket**)result;
	}

	/// <summary>
	/// No element in [_First, _Last) is touched; the range and _Al are only accepted.
	/// </summary>
	internal unsafe static void nft(EdgeInfo* _First, EdgeInfo* _Last, wt* _Al)
	{
	}

	internal unsafe static EdgeInfo* Forward(EdgeInfo* _Arg)
	{
		return _Arg;
	}

	internal unsafe static vo* nfy(vo* _Val)
	{
		return _Val;
	}

	internal unsafe static hz* ngf(hz* _Arg)
	{
		return _Arg;
	}

	internal unsafe static CrossPiketLineBesier3* Exchange(CrossPiketLineBesier3** _Val, void** _New_val)
	{
		long result = *(long*)_Val;
		*(long*)_Val = *(long*)_New_val;
		return (CrossPiketLineBesier3*)result;
	}

	/// <summary>
	/// _0 is unused; the result is nkq's hash of the key, the same as mvn.
	/// </summary>
	internal unsafe static ulong ngj(wx* _0, int* _Keyval)
	{
		return nkq(_Keyval);
	}

	/// <summary>
	/// Returns the rk* address held in the slot that _It points to.
	/// </summary>
	internal unsafe static rk* ngl(rk** _It)
	{
		return (rk*)(*(long*)_It);
	}

	internal unsafe static vq* ngo(vq* _Val)
	{
		return _Val;
	}

	internal unsafe static OutputType* Forward(OutputType* _Arg)
	{
		return _Arg;
	}

	internal unsafe static Vertice* Forward(Vertice* _Arg)
	{
		return _Arg;
	}

	internal unsafe static void nha(VerticeTriangle* _First, VerticeTriangle* _Last, xh* _Al)
	{
	}

	internal unsafe static VerticeTriangle* Forward(VerticeTriangle* _Arg)
	{
		return _Arg;
	}

	internal unsafe static nj* nhe(nj* _Arg)
	{
		return _Arg;
	}

	internal unsafe static kd* nhi(kd* _Val)
	{
		return _Val;
	}

	internal unsafe static PiketWall* Forward(PiketWall* _Arg)
	{
		return _Arg;
	}

	internal unsafe static kf* nho(kf* _Val)
	{
		return _Val;
	}

	internal unsafe static kf* nhp(kf* _Val)
	{
		return _Val;
	}

	internal unsafe static void nhq(Wall* _First, Wall* _Last, ic* _Al)
	{
	}

	internal unsafe static Piket** nhs(Piket** _Ptr)
	{
		return _Ptr;
	}

	internal unsafe static kg* nht(kg* _Val)
	{
		return _Val;
	}

	internal unsafe static kg* nhu(kg* _Val)
	{
		return _Val;
	}

	internal unsafe static ie* nhw(ie* _Arg)
	{
		return _Arg;
	}

	internal unsafe static Piket** nhx(Piket*** _Val, void** _New_val)
	{
		long result = *(long*)_Val;
		*(long*)_Val = *(long*)_New_val;
		return (Piket**)result;
	}

	internal unsafe static fb* nib(fb* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// The length passes through unchanged.
	/// </summary>
	internal static ulong nic(ulong _Len)
	{
		return _Len;
	}

	internal unsafe static ut* nie(ut* _Val)
	{
		return _Val;
	}

	internal unsafe static ut* nif(ut* _Val)
	{
		return _Val;
	}

	internal unsafe static tx* nig(tx* _Val)
	{
		return _Val;
	}

	internal unsafe static tq* nih(tq* _Val)
	{
		return _Val;
	}

	internal unsafe static th* nii(th* _Val)
	{
		return _Val;
	}

	internal unsafe static wa* nij(wa* _Val)
	{
		return _Val;
	}

	internal unsafe static vh* nil(vh* _Val)
	{
		return _Val;
	}

	/// <summary>
	/// Like the other empty range methods here, this leaves every element between _First and _Last
	/// untouched.
	/// </summary>
	internal unsafe static void nin(tn* _First, tn* _Last, xp* _Al)
	{
	}

	internal unsafe static void nio(int* _First, int* _Last, uy* _Al)
	{
	}

	internal unsafe static void nip(ts* _First, ts* _Last, we* _Al)
	{
	}

	internal unsafe static void niq(ExtWallProj* _First, ExtWallProj* _Last, wh* _Al)
	{
	}

	internal unsafe static void nir(ri* _First, ri* _Last)
	{
	}

	internal unsafe static void niu(xv* _Al, yx* _Ptr)
	{
		// Releases 40 bytes, which is the size of one element from the yx* Allocate.
		delete(_Ptr, 40uL);
	}

	/// <summary>
	/// Copies the float at _2 into the first 4 bytes of a. The tag arguments have no influence on
	/// the stored value.
	/// </summary>
	internal unsafe static aae* niv(aae* a, _Zero_then_variadic_args_t __unnamed000, _Zero_then_variadic_args_t* _1, float* _2)
	{
		_Zero_then_variadic_args_t spp = default(_Zero_then_variadic_args_t);
		spp = *_1;
		*(float*)a = *_2;
		return a;
	}

	internal unsafe static void niw(rj* _First, rj* _Last)
	{
	}

	internal unsafe static void Deallocate(xz* _Al, yz* _Ptr)
	{
		// Releases 48 bytes, which is the size of one element from the yz* Allocate.
		delete(_Ptr, 48uL);
	}

	/// <summary>
	/// Same as niv: the only effect is writing *_2 into a's leading float.
	/// </summary>
	internal unsafe static aaf* nja(aaf* a, _Zero_then_variadic_args_t __unnamed000, _Zero_then_variadic_args_t* _1, float* _2)
	{
		_Zero_then_variadic_args_t spp = default(_Zero_then_variadic_args_t);
		spp = *_1;
		*(float*)a = *_2;
		return a;
	}

	internal unsafe static vj* njb(vj* _Val)
	{
		return _Val;
	}

	internal unsafe static vl* njc(vl* _Val)
	{
		return _Val;
	}

	internal unsafe static void nje(float* _First, float* _Last, uf* _Al)
	{
	}

	internal unsafe static void njf(Vector3* _First, Vector3* _Last, yc* _Al)
	{
	}

	internal unsafe static void njg(wykobi.uh* _First, wykobi.uh* _Last, wo* _Al)
	{
	}

	internal unsafe static void njh(WallTriangle* _First, WallTriangle* _Last, wq* _Al)
	{
	}

	internal unsafe static void nji(un* _First, un* _Last, yf* _Al)
	{
	}

	internal unsafe static void njj(Piket** _First, Piket** _Last, up* _Al)
	{
	}

	/// <summary>
	/// Copies the pointer value from _Val into _Obj; the pointed-to node is shared, not duplicated.
	/// </summary>
	internal unsafe static void Construct(vn** _Obj, vn** _Val)
	{
		*(long*)_Obj = *(long*)_Val;
	}

	internal unsafe static void njm(yi* _Al, vn* _Ptr)
	{
		// Releases 24 bytes, which is the size of one element from the vn* Allocate.
		delete(_Ptr, 24uL);
	}

	internal unsafe static wu* njn(wu* _Val)
	{
		return _Val;
	}

	internal unsafe static void njp(rk* _First, rk* _Last)
	{
	}

	/// <summary>
	/// Same slot copy as the vn** Construct: afterwards _Obj and _Val refer to the same vp node.
	/// </summary>
	internal unsafe static void Construct(vp** _Obj, vp** _Val)
	{
		*(long*)_Obj = *(long*)_Val;
	}

	internal unsafe static void Deallocate(yn* _Al, vp* _Ptr)
	{
		// Releases 24 bytes, which is the size of one element from the vp* Allocate.
		delete(_Ptr, 24uL);
	}
}
