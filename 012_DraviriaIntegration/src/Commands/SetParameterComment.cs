/*
 * Collects parameter and value-string pairs for one device and applies them all in a single call
 * when executed. Callers add entries through AddParameterComment before execution, and DoExecute
 * passes the whole list to the device's SetComment with true as its second argument.
 */
using System.Collections.Generic;

using Syritia.ObjectStore;
using Draviria.Integration;
using Draviria.IntegrationDomain;
using Draviria.Integration.Properties;
using Draviria.DeviceSchema;

namespace Draviria.Integration.Commands
{
	/// <summary>
	///  パラメータ設定するColdDataに登録した内容を保持するCommand
	/// </summary>
	public class SetParameterComment : CommandBase
	{
		private IDevice mDevice;
		private List<ParameterComment> mParameterComments;

		public SetParameterComment(IObjectStore objectStore, IDevice device)
			: base(objectStore)
		{
			mDevice = device;
			mParameterComments = new List<ParameterComment>();
		}

		public override string CommandName
		{
			get { return "SetParameter"; }
		}

		public IList<ParameterComment> ParameterComments
		{
			// Returns a read-only wrapper over the live list, so callers see later additions but
			// cannot add entries themselves.
			get { return this.mParameterComments.AsReadOnly(); }
		}

        public void AddParameterComment(IParameter parameter, string valueString)
		{
			ParameterComment comment = new ParameterComment();
			comment.Parameter = parameter;
			comment.Value = valueString;
			mParameterComments.Add(comment);
		}

		protected override void DoExecute()
		{
			mDevice.SetComment(mParameterComments, true);
		}
	}
}
