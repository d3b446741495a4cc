/*
 * Registers fixed sets of regims on a Format object. Each method makes a series of AddRegim calls,
 * and each call pairs a RegimsEnum value with two strings and an integer code. Many methods hand
 * the common set of Option1, Option2, Option3 and Standard to AddOption123AndStandartRegims and
 * pass only the four codes. The class has no fields, so the only state touched is the Format
 * passed in. Nothing in the class orders one method's calls against another's.
 */
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement {
	/// <summary>
	/// Every member is internal, so despite the public class only code in the same assembly can
	/// call these methods. Each method takes the target Format as its only input and returns
	/// nothing.
	/// </summary>
	public static class FillRegims {
		/// <summary>
		/// Adds Option1 to Option3 with codes 441, 442 and 443, and Standard with 440, one below
		/// the option run. The inline strings are "Option1" with no space. Calling
		/// AddOption123AndStandartRegims(441, 442, 443, 440, format) instead would pass "Option 1"
		/// and so on as the second string, so swapping this body for the helper changes the data
		/// registered.
		/// </summary>
		internal static void FillRegimsForFormatCode310(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 441);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 442);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 443);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 440);
		}

		/// <summary>
		/// Same four regims and inline strings as the method above, with options at 437 to 439 and
		/// Standard at 436. These same numbers appear in FillRegimsForFormatCode18 as Option1 to
		/// Option4, so a code is not unique across methods.
		/// </summary>
		internal static void FillRegimsForFormatCode309(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 437);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 438);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 439);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 436);
		}

		/// <summary>
		/// Same four-entry shape with options at 712 to 714 and Standard at 711. 711 to 713 also
		/// appear in FillRegimsForFormatCode125 as Option8 to Option10.
		/// </summary>
		internal static void FillRegimsForFormatCode700(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 712);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 713);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 714);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 711);
		}

		/// <summary>
		/// Options at 433 to 435 and Standard at 432. In FillRegimsForFormatCode18 the same four
		/// numbers belong to Nations, Norwest, UnionBankOfCA and WellsFargo.
		/// </summary>
		internal static void FillRegimsForFormatCode308(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 433);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 434);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 435);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 432);
		}

		/// <summary>
		/// Unlike its neighbours, this set has no Option1. It adds PAYEXTCL in its place, so a
		/// lookup for Option1 on this format finds nothing from this method.
		/// </summary>
		internal static void FillRegimsForFormatCode20(Format format) {
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 183);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 184);
			// PAYEXTCL is registered only here in this class, with code 122. That number sits
			// between this format's Standard (120) and the neighbouring formats' Standard codes
			// 119 and 121.
			format.AddRegim(RegimsEnum.PAYEXTCL, "PAYEXTCL", "PAYEXTCL", 122);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 120);
		}

		/// <summary>
		/// Options run 177 to 179 while Standard is 119, far from the option run. The strings are
		/// the no-space form, which is why the helper is not used here.
		/// </summary>
		internal static void FillRegimsForFormatCode19(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 177);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 178);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 179);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 119);
		}

		/// <summary>
		/// Options 180 to 182 continue directly after FillRegimsForFormatCode19's 177 to 179.
		/// Standard is 121.
		/// </summary>
		internal static void FillRegimsForFormatCode21(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 180);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 181);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 182);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 121);
		}

		/// <summary>
		/// For 302, 303 and 304, each format takes a block of four consecutive codes with Standard
		/// first. For example, 303 uses 412 for Standard and 413 to 415 for the options; 302 uses
		/// 408 to 411, and 304 uses 416 to 419.
		/// </summary>
		internal static void FillRegimsForFormatCode303(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 413);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 414);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 415);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 412);
		}

		/// <summary>
		/// The block here is 408 to 411, with Standard at 408 and the options at 409, 410 and 411.
		/// </summary>
		internal static void FillRegimsForFormatCode302(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 409);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 410);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 411);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 408);
		}

		/// <summary>
		/// The block here is 416 to 419. FillRegimsForFormatCode305 continues the run at 420 to 423
		/// through the helper.
		/// </summary>
		internal static void FillRegimsForFormatCode304(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 417);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 418);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 419);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 416);
		}

	   /// <summary>
	   /// Registers 22 regims: eleven named bank entries, Option1 to Option10, then Standard. The
	   /// non-Standard codes run without a gap from 425 (BOA) to 445 (Option10). Standard stands
	   /// apart at 422.
	   /// </summary>
	   internal static void FillRegimsForFormatCode18(Format format) {
			// The calls are not in numeric order: BankOfNewYork (426) is added before BOA (425).
			// The same ordering holds in every method with the bank list.
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 426);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 425);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 427);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 428);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 429);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 430);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 431);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 432);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 433);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 434);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 435);
			// Option1 to Option10 take 436 to 445, one per call. These overlap the codes
			// FillRegimsForFormatCode309 and FillRegimsForFormatCode310 use for their own regims.
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 436);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 437);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 438);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 439);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 440);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 441);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 442);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 443);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 444);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 445);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 422);
		}

		/// <summary>
		/// Same 22 regims as FillRegimsForFormatCode18, but Standard (446) sits directly below the
		/// run. Tracing the numbers, BOA gets 447 and Option10 gets 467, and 467 − 446 = 21 matches
		/// the 21 non-Standard entries.
		/// </summary>
		internal static void FillRegimsForFormatCode23(Format format) {
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 448);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 447);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 449);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 450);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 451);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 452);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 453);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 454);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 455);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 456);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 457);
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 458);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 459);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 460);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 461);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 462);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 463);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 464);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 465);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 466);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 467);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 446);
		}

		/// <summary>
		/// Same 22 regims with Standard at 490 and BOA at 491. Norwest gets 499 and the next call,
		/// UnionBankOfCA, gets 502, so 500 and 501 are not passed by this method. From there the
		/// run continues to Option10 at 513.
		/// </summary>
		internal static void FillRegimsForFormatCode25(Format format) {
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 492);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 491);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 493);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 494);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 495);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 496);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 497);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 498);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 499);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 502);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 503);
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 504);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 505);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 506);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 507);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 508);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 509);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 510);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 511);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 512);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 513);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 490);
		}

		/// <summary>
		/// Contiguous variant: Standard 468, then BOA 469 through Option10 489. The methods for 23,
		/// 24 and 25 appear in the order 23, 25, 24, but their code ranges ascend 446, 468, 490.
		/// </summary>
		internal static void FillRegimsForFormatCode24(Format format) {
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 470);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 469);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 471);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 472);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 473);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 474);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 475);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 476);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 477);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 478);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 479);
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 480);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 481);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 482);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 483);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 484);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 485);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 486);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 487);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 488);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 489);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 468);
		}

		/// <summary>
		/// Through the helper, Option1 gets 168, Option2 169, Option3 170 and Standard 116. The
		/// second strings are "Option 1", "Option 2" and "Option 3" with spaces.
		/// </summary>
		internal static void FillRegimsForFormatCode16(Format format) {
			AddOption123AndStandartRegims(168, 169, 170, 116, format);
		}

		/// <summary>
		/// For the helper-based formats 4 to 17, Option1 is 120 plus three times the format number,
		/// and Standard is 100 plus it. Here 120 + 3 × 10 = 150 and 100 + 10 = 110.
		/// </summary>
		internal static void FillRegimsForFormatCode10(Format format) {
			AddOption123AndStandartRegims(150, 151, 152, 110, format);
		}

		/// <summary>
		/// Registers a single entry, Standard with code 762, and no options.
		/// </summary>
		internal static void FillRegimsForFormatCode827(Format format) {
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 762);
		}

		internal static void FillRegimsForFormatCode17(Format format) {
			AddOption123AndStandartRegims(171, 172, 173, 117, format);
		}

		internal static void FillRegimsForFormatCode13(Format format) {
			AddOption123AndStandartRegims(159, 160, 161, 113, format);
		}

		internal static void FillRegimsForFormatCode14(Format format) {
			AddOption123AndStandartRegims(162, 163, 164, 114, format);
		}

		/// <summary>
		/// Standard (187) is directly below the option codes 188 to 190. It does not follow the
		/// 100-plus-number pattern of formats 1 to 17.
		/// </summary>
		internal static void FillRegimsForFormatCode22(Format format) {
			AddOption123AndStandartRegims(188, 189, 190, 187, format);
        }

		internal static void FillRegimsForFormatCode12(Format format) {
            AddOption123AndStandartRegims(156, 157, 158, 112, format);
        }

		internal static void FillRegimsForFormatCode11(Format format) {
            AddOption123AndStandartRegims(153, 154, 155, 111, format);
        }

		/// <summary>
		/// Pattern check: 120 + 3 × 5 = 135 for Option1, and 100 + 5 = 105 for Standard.
		/// </summary>
		internal static void FillRegimsForFormatCode5(Format format) {
            AddOption123AndStandartRegims(135, 136, 137, 105, format);
        }

		internal static void FillRegimsForFormatCode6(Format format) {
            AddOption123AndStandartRegims(138, 139, 140, 106, format);
        }

		internal static void FillRegimsForFormatCode7(Format format) {
            AddOption123AndStandartRegims(141, 142, 143, 107, format);
        }

		internal static void FillRegimsForFormatCode9(Format format) {
            AddOption123AndStandartRegims(147, 148, 149, 109, format);
        }

		internal static void FillRegimsForFormatCode8(Format format) {
            AddOption123AndStandartRegims(144, 145, 146, 108, format);
        }

		internal static void FillRegimsForFormatCode15(Format format) {
            AddOption123AndStandartRegims(165, 166, 167, 115, format);
        }

		/// <summary>
		/// Like the other bank-list methods but without a Standard call. OptionTreasury is added
		/// after the banks with code 624, one below BOA's 625. Its two strings differ: "Option
		/// treasury" and "Standard".
		/// </summary>
		internal static void FillRegimsForFormatCode118(Format format) {
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 626);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 625);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 627);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 628);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 629);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 630);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 631);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 632);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 633);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 634);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 635);
			format.AddRegim(RegimsEnum.OptionTreasury, "Option treasury", "Standard", 624);
			// Option1 to Option10 take 636 to 645, continuing the run from BankOfNewYork 626
			// through WellsFargo 635.
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 636);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 637);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 638);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 639);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 640);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 641);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 642);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 643);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 644);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 645);
		}

		/// <summary>
		/// Contiguous bank-list set: Standard 646, then BOA 647 through Option10 667, which is 21
		/// codes above Standard.
		/// </summary>
		internal static void FillRegimsForFormatCode123(Format format) {
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 648);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 647);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 649);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 650);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 651);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 652);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 653);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 654);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 655);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 656);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 657);
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 658);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 659);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 660);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 661);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 662);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 663);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 664);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 665);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 666);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 667);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 646);
		}

		/// <summary>
		/// Same shape as FillRegimsForFormatCode25, 200 higher: Standard 690, Norwest 699, then
		/// UnionBankOfCA 702, leaving out 700 and 701. Option8 to Option10 (711 to 713) reuse
		/// numbers from FillRegimsForFormatCode700.
		/// </summary>
		internal static void FillRegimsForFormatCode125(Format format) {
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 692);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 691);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 693);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 694);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 695);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 696);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 697);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 698);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 699);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 702);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 703);
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 704);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 705);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 706);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 707);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 708);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 709);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 710);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 711);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 712);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 713);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 690);
		}

		/// <summary>
		/// Contiguous set from Standard 668 through Option10 689.
		/// </summary>
		internal static void FillRegimsForFormatCode124(Format format) {
			format.AddRegim(RegimsEnum.BankOfNewYork, "Bank of New York", "Bank of New York", 670);
			format.AddRegim(RegimsEnum.BOA, "BOA", "BOA", 669);
			format.AddRegim(RegimsEnum.Chase, "Chase", "Chase", 671);
			format.AddRegim(RegimsEnum.Citibank, "Citibank", "Citibank", 672);
			format.AddRegim(RegimsEnum.FirstChicago, "First Chicago", "First Chicago", 673);
			format.AddRegim(RegimsEnum.FirstUnion, "First Union", "First Union", 674);
			format.AddRegim(RegimsEnum.Mellon, "Mellon", "Mellon", 675);
			format.AddRegim(RegimsEnum.Nations, "Nations", "Nations", 676);
			format.AddRegim(RegimsEnum.Norwest, "Norwest", "Norwest", 677);
			format.AddRegim(RegimsEnum.UnionBankOfCA, "Union bank of CA", "Union bank of CA", 678);
			format.AddRegim(RegimsEnum.WellsFargo, "Wells Fargo", "Wells Fargo", 679);
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 680);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 681);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 682);
			format.AddRegim(RegimsEnum.Option4, "Option4", "Option4", 683);
			format.AddRegim(RegimsEnum.Option5, "Option5", "Option5", 684);
			format.AddRegim(RegimsEnum.Option6, "Option6", "Option6", 685);
			format.AddRegim(RegimsEnum.Option7, "Option7", "Option7", 686);
			format.AddRegim(RegimsEnum.Option8, "Option8", "Option8", 687);
			format.AddRegim(RegimsEnum.Option9, "Option9", "Option9", 688);
			format.AddRegim(RegimsEnum.Option10, "Option10", "Option10", 689);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", 668);
		}

		/// <summary>
		/// Has Option1 to Option3 but no Standard entry. OptionTreasury is added with code 216 and
		/// the second string "Standart". For formats 105 to 116 Option1 follows 3 × number − 80, so
		/// 3 × 116 − 80 = 268 here.
		/// </summary>
		internal static void FillRegimsForFormatCode116(Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option1", 268);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 269);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 270);
			format.AddRegim(RegimsEnum.OptionTreasury, "OptionTreasury", "Standart", 216);
		}

		/// <summary>
		/// No Option1 call. OptionGrouping is added last with code 250, directly below Option2's
		/// 251, and its second string is "Option 1".
		/// </summary>
		internal static void FillRegimsForFormatCode110(Format format) {
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option2", 251);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 252);
			format.AddRegim(RegimsEnum.OptionTreasury, "OptionTreasury", "Standart", 210);
			format.AddRegim(RegimsEnum.OptionGrouping, "Option Grouping", "Option 1", 250);
		}

		/// <summary>
		/// Only two entries: OptionTreasury at 763 and OptionGrouping at 295. Both pass second
		/// strings unlike their first ("Treasury", "TREAGROUPING").
		/// </summary>
		internal static void FillRegimsForFormatCode727(Format format) {
			format.AddRegim(RegimsEnum.OptionTreasury, "Option Treasury", "Treasury", 763);
			format.AddRegim(RegimsEnum.OptionGrouping, "Option Grouping", "TREAGROUPING", 295);
		}

		/// <summary>
		/// Helper with 262 to 264 and 214. This fits the 100-series pattern: 3 × 114 − 80 = 262,
		/// and 114 + 100 = 214.
		/// </summary>
		internal static void FillRegimsForFormatCode114(Format format) {
			AddOption123AndStandartRegims(262, 263, 264, 214, format);
		}

		/// <summary>
		/// Standard 287 sits directly below the options 288 to 290, matching the layout of
		/// FillRegimsForFormatCode22 at 187 to 190.
		/// </summary>
		internal static void FillRegimsForFormatCode122(Format format) {
			AddOption123AndStandartRegims(288, 289, 290, 287, format);
		}
 
		internal static void FillRegimsForFormatCode112(Format format) {
			AddOption123AndStandartRegims(256, 257, 258, 212, format);
		}
 
		internal static void FillRegimsForFormatCode111(Format format) {
			AddOption123AndStandartRegims(253, 254, 255, 211, format);
		}

		/// <summary>
		/// For formats 105, 106, 111, 112, 114 and 115, Option1 is 3 × number − 80 and Standard is
		/// number + 100. Here that gives 235 and 205.
		/// </summary>
		internal static void FillRegimsForFormatCode105(Format format) {
			AddOption123AndStandartRegims(235, 236, 237, 205, format);
		}
		
		internal static void FillRegimsForFormatCode106(Format format) {
			AddOption123AndStandartRegims(238, 239, 240, 206, format);
		}
		
		/// <summary>
		/// OptionGrouping takes the place of Option2, with second string "Option 2" and code 245;
		/// there is no Option1. Standard here passes "Standard" for both strings, while every other
		/// Standard entry in the class passes "Standart".
		/// </summary>
		internal static void FillRegimsForFormatCode108(Format format) {
			format.AddRegim(RegimsEnum.OptionTreasury, "OptionTreasury", "Standart", 244);
			format.AddRegim(RegimsEnum.OptionGrouping, "Option Grouping", "Option 2", 245);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option3", 246);
			format.AddRegim(RegimsEnum.Standard, "Standard", "Standard", 208);
		}
		
		internal static void FillRegimsForFormatCode115(Format format) {
			AddOption123AndStandartRegims(265, 266, 267, 215, format);
		}

		/// <summary>
		/// Continues the 302 to 304 blocks: Standard 420, options 421 to 423. Unlike those methods
		/// it uses the helper, so the second strings carry spaces.
		/// </summary>
		internal static void FillRegimsForFormatCode305(Format format) {
			AddOption123AndStandartRegims(421, 422, 423, 420, format);
		}

		/// <summary>
		/// BBANOption and IBANOption are added before the helper's four, giving six entries.
		/// Option1's code 125 follows BBAN 124 and IBAN 123, but Option2 and Option3 jump to 185
		/// and 186.
		/// </summary>
		internal static void FillRegimsForFormatCode3(Format format) {
            format.AddRegim(RegimsEnum.BBANOption, "BBANOption", "Option BBAN", 124);
            format.AddRegim(RegimsEnum.IBANOption, "IBANOption", "Option IBAN", 123);
            AddOption123AndStandartRegims(125, 185, 186, 103, format);
        }

		internal static void FillRegimsForFormatCode4(Format format) {
            // Fits the format 4 to 17 pattern: 120 + 3 × 4 = 132 and 100 + 4 = 104.
            AddOption123AndStandartRegims(132, 133, 134, 104, format);
        }


        internal static void FillRegimsForFormatCode1(Format format) {
            // Standard 101 follows the 100-plus-number rule. Option1 at 126 does not fit the
            // Option1 rule, which would give 123.
            AddOption123AndStandartRegims(126, 127, 128, 101, format);
        }


		/// <summary>
		/// Options 129 to 131 continue directly after FillRegimsForFormatCode1's 126 to 128.
		/// Standard is 102.
		/// </summary>
		internal static void FillRegimsForFormatCode2(Format format) {
            AddOption123AndStandartRegims(129, 130, 131, 102, format);
        }


        /// <summary>
        /// Same six-entry layout as FillRegimsForFormatCode3, but here all codes are contiguous:
        /// Standard 192, IBAN 193, BBAN 194, then options 195 to 197.
        /// </summary>
        internal static void FillRegimsForFormatCode28(Format format) {
            format.AddRegim(RegimsEnum.BBANOption, "BBANOption", "Option BBAN", 194);
            format.AddRegim(RegimsEnum.IBANOption, "IBANOption", "Option IBAN", 193);
            AddOption123AndStandartRegims(195, 196, 197, 192, format);
        }


		/// <summary>
		/// Four entries with no Option1 and no Standard. OptionGrouping and OptionTreasury replace
		/// them, and the option strings use the spaced form. Option2 and Option3 get 285 and 286,
		/// away from OptionGrouping's 225.
		/// </summary>
		internal static void FillRegimsForFormatCode103(Format format) {
			format.AddRegim(RegimsEnum.OptionGrouping, "Option Grouping", "TREAGROUPING", 225);
			format.AddRegim(RegimsEnum.OptionTreasury, "Option treasury", "treasury", 203);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option 2", 285);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option 3", 286);
}
		/// <summary>
		/// Same four regims as FillRegimsForFormatCode103, but here Option2 and Option3 (233, 234)
		/// follow OptionGrouping (232) directly. OptionTreasury's 204 is 100 above the format
		/// number.
		/// </summary>
		internal static void FillRegimsForFormatCode104(Format format) {
			format.AddRegim(RegimsEnum.OptionGrouping, "Option Grouping", "TREAGROUPING", 232);
			format.AddRegim(RegimsEnum.OptionTreasury, "Option treasury", "treasury", 204);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option 2", 233);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option 3", 234);
		}

		/// <summary>
		/// OptionGrouping 226 with options 227 and 228, and OptionTreasury 201. Format 102
		/// continues this run at 229 to 231, and 104 continues it at 232 to 234.
		/// </summary>
		internal static void FillRegimsForFormatCode101(Format format) {
			format.AddRegim(RegimsEnum.OptionGrouping, "Option Grouping", "TREAGROUPING", 226);
			format.AddRegim(RegimsEnum.OptionTreasury, "Option treasury", "treasury", 201);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option 2", 227);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option 3", 228);
		}

		/// <summary>
		/// OptionGrouping 229 with options 230 and 231, and OptionTreasury 202, filling the block
		/// between formats 101 and 104.
		/// </summary>
		internal static void FillRegimsForFormatCode102(Format format) {
			format.AddRegim(RegimsEnum.OptionGrouping, "Option Grouping", "TREAGROUPING", 229);
			format.AddRegim(RegimsEnum.OptionTreasury, "Option treasury", "treasury", 202);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option 2", 230);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option 3", 231);
		}

		/// <summary>
		/// Registers the shared four-entry set on the given format: the options first, then
		/// Standard. Only the codes vary; the enum values and strings are fixed, and the second
		/// strings use the spaced form. All four codes are plain ints matched by position, so
		/// passing them in the wrong order still compiles but assigns the numbers to the wrong
		/// regims. The Format comes last, after the codes.
		/// </summary>
		internal static void AddOption123AndStandartRegims(int option1Code, int option2Code, int option3Code, int standartCode, Format format) {
			format.AddRegim(RegimsEnum.Option1, "Option1", "Option 1", option1Code);
			format.AddRegim(RegimsEnum.Option2, "Option2", "Option 2", option2Code);
			format.AddRegim(RegimsEnum.Option3, "Option3", "Option 3", option3Code);
			format.AddRegim(RegimsEnum.Standard, "Standart", "Standart", standartCode);
		}

	}
}
