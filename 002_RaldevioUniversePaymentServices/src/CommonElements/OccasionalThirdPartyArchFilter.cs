/*
 * Builds query filters for the archived occasional third party table. Four named field expressions
 * cover the row ID, transaction number, transaction type and site number, each made with
 * BaseFilter.CreateFieldExpression and a column type descriptor. Callers combine them with
 * AddExpression, as OccasionalThirdPartyArchManager.SearchByTrnNumber does, and PK_Filter exposes
 * the ID expression as the key.
 */
using System;
using Raldevio.Universe.Kernel;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Core.DbInteraction.Filters;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
	public class OccasionalThirdPartyArchFilter : BaseFilter
	{
		public readonly FieldExpression OccasionalThirdPartyID_Filter;
	
		public readonly FieldExpression TransactionNumber_Filter;
		
		public readonly FieldExpression TransactionType_Filter;

		public readonly FieldExpression SiteNumber_Filter;
		
		/// <summary>
		/// Each readonly expression is created once here under its own field name, so every
		/// instance carries all four.
		/// </summary>
		public OccasionalThirdPartyArchFilter() 
		{
			OccasionalThirdPartyID_Filter = New_OccasionalThirdPartyID_Filter ("OccasionalThirdPartyID_Filter");
						
			TransactionNumber_Filter = New_TransactionNumber_Filter("TransactionNumber_Filter");
			
			TransactionType_Filter = New_TransactionType_Filter("TransactionType_Filter");

            SiteNumber_Filter = New_SiteNumber_Filter("SiteNumber_Filter");
		}
        /// <summary>
        /// Marks the ID expression as the primary key filter; it targets
        /// OccasionalThirdPartyArchID, the same column as the entity's key property.
        /// </summary>
        public override global::Raldevio.Universe.Core.DbInteraction.Filters.Expression PK_Filter
        {
            get
            {
                return OccasionalThirdPartyID_Filter;
            }
        }
	
		public FieldExpression New_OccasionalThirdPartyID_Filter (string exprName)
		{
			return CreateFieldExpression (TypeDescriptor.Integer, OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.OccasionalThirdPartyArchID, exprName);
		}
		
		/// <summary>
		/// Each parameterless overload passes string.Empty as the name and returns a new unnamed
		/// expression, separate from the readonly fields.
		/// </summary>
		public FieldExpression New_OccasionalThirdPartyID_Filter ()
		{
			return New_OccasionalThirdPartyID_Filter (string.Empty);
		}
		
		public FieldExpression New_TransactionNumber_Filter (string exprName)
		{
			return CreateFieldExpression (TypeDescriptor.NVarChar, OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.TransactionNumber, exprName);
		}
		
		public FieldExpression New_TransactionNumber_Filter()
		{
			return New_TransactionNumber_Filter (string.Empty);
		}

		public FieldExpression New_TransactionType_Filter (string exprName)
		{
			// TransactionType and SiteNumber are described as Decimal here, while the entity holds
			// them as TransactionCategories and short.
			return CreateFieldExpression (TypeDescriptor.Decimal, OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.TransactionType, exprName);
		}
		
		public FieldExpression New_TransactionType_Filter()
		{
			return New_TransactionType_Filter (string.Empty);
		}
		
		public FieldExpression New_SiteNumber_Filter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.Decimal, OccasionalThirdPartyArchDBFields.TableName, OccasionalThirdPartyArchDBFields.SiteNumber, exprName);
		}
		
		public FieldExpression New_SiteNumber_Filter()
		{
			return New_SiteNumber_Filter(string.Empty);
		}
	}
}
