using Raldevio.Universe.Kernel;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services.CommonElements;

namespace Raldevio.Universe.Payment.Services.CommonElements.DataSets
{
#region Data Sets: generic (should not be changed manually)

	#region dsOccasionalThirdPartiesArch dataset

	public partial class dsOccasionalThirdPartiesArch : BaseDataSetRowCollection
	{
	}

	#endregion

#endregion

}
