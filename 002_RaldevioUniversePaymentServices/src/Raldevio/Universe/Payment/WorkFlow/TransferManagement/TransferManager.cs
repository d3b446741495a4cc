/*
 * Declares the converters that store FinancingMode and the domestic, international and commercial
 * method-of-payment enums as Int16 column values. Each class has an empty body and takes all its
 * conversion logic from EnumNumBaseConverter, specialised by its type arguments.
 */
using System;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Market.Services;
using Raldevio.Universe.Core.Technical;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{
	#region FinancingModePropertyConverter
	/// <summary>
	/// Changing Int16 here changes the stored number type for every property bound with this
	/// converter.
	/// </summary>
	public class FinancingModePropertyConverter : EnumNumBaseConverter<FinancingMode,Int16>
	{
	}
	#endregion
	#region DomesticMethodOfPaymentPropertyConverter
	public class DomesticMethodOfPaymentPropertyConverter : EnumNumBaseConverter<DomesticMethodOfPayment,Int16>
	{
	}
	#endregion
	#region InternationalMethodOfPaymentPropertyConverter
	public class InternationalMethodOfPaymentPropertyConverter : EnumNumBaseConverter<InternationalMethodOfPayment,Int16>
	{
	}
	#endregion
	#region CommercialMethodOfPaymentPropertyConverter
	public class CommercialMethodOfPaymentPropertyConverter : EnumNumBaseConverter<CommercialMethodOfPayment,Int16>
	{
	}
	#endregion
}
