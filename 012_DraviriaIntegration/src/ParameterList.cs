/*
 * Builds a tree of parameter groups from a device variable description. Each nested variable group
 * becomes a child list and each variable becomes a Parameter, and all of them share the same
 * current-values dictionary. GetParameter walks the tree depth-first, checking a list's own
 * parameters before its children. GetCurrentValues flattens the whole tree into one path-to-value
 * map.
 */
using System;
using System.Collections.Generic;

using Draviria.DeviceSchema;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
    /// <summary>
    /// Implementation for IParameterList
    /// </summary>
    public class ParameterList : IParameterList
    {
        #region members

        private Fdt_DtmVariables mDtmVariables;
        private List<IParameter> mParameters;
        private List<IParameterList> mChildren;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructors.
        /// </summary>
        /// <param name="dtmVariables"></param>
        /// <param name="currentValues"></param>
        public ParameterList(
                        Fdt_DtmVariables dtmVariables,
                        IDictionary<string, string> currentValues)
        {
            // Must be assigned before the loop below, because each Parameter is given this list's
            // Name, which reads mDtmVariables.
            mDtmVariables = dtmVariables;

            mChildren = new List<IParameterList>();
            mParameters = new List<IParameter>();

            // A null description yields a list with no parameters or children, and its Name and
            // Descriptor are empty strings.
            if (dtmVariables != null)
            {
                // Entries keep their source order, and entries that are neither a variable group
                // nor a variable are skipped. Child groups are built recursively and are passed
                // the same currentValues dictionary.
                foreach (object dtmvar in dtmVariables.GroupInDtmVariables)
                {
                    if (dtmvar is Fdt_DtmVariables)
                    {
                        mChildren.Add(
                                new ParameterList(
                                        (Fdt_DtmVariables)dtmvar,
                                        currentValues));
                    }
                    else if (dtmvar is Fdt_DtmVariable)
                    {
                        mParameters.Add(
                            new Parameter(Name, (Fdt_DtmVariable)dtmvar, currentValues));
                    }
                }
            }
        }

        #endregion

        #region IParameterList members

        /// <summary>The Name attribute.</summary>
        /// <value>DtmVariables name.</value>
        public virtual string Name
        {
            get
            {
                if (mDtmVariables == null)
                {
                    return String.Empty;
                }
                else
                {
                    return mDtmVariables.name;
                }
            }
        }

        /// <summary>The Descriptor attribute.</summary>
        /// <value>Descriptor for the DtmVariables</value>
        public virtual string Descriptor
        {
            get
            {
                if (mDtmVariables == null)
                {
                    return String.Empty;
                }
                else
                {
                    return mDtmVariables.descriptor;
                }
            }
        }

        /// <summary>Getting <c>IParameter</c> members</summary>
        /// <value>List of <c>IParameter</c></value>
        public virtual IList<IParameter> Parameters
        {
            // Returns the backing list itself, so a caller's additions or removals change this
            // list.
            get { return mParameters; }
        }

        /// <summary> Getting <c>IParameterList</c> members </summary>
        /// <value> List of <c>IParameterList</c> </value>
        public virtual IList<IParameterList> Children
        {
            get { return mChildren; }
        }

        /// <summary> Getting <c>Fdt_DtmVariables</c></summary>
        /// <value> <c>Fdt_DtmVariables</c></value>
        public virtual object DtmVariables
        {
            get { return mDtmVariables; }
        }

        /// <summary>Get <c>IParameter</c>.</summary>
        /// <param name="parameterName">Parameter name</param>
        /// <returns><c>IParameter</c></returns>
        public virtual IParameter GetParameter(string parameterName)
        {
            IParameter retParameter = null;

            foreach (IParameter parameter in mParameters)
            {
                // Both names are trimmed, so " Speed" matches "Speed ", but the comparison is
                // otherwise case-sensitive. parameterName must be non-null whenever there is a
                // parameter to compare.
                if (parameter.Name.Trim() == parameterName.Trim())
                {
                    retParameter = parameter;
                    break;
                }
            }

            if (retParameter == null)
            {
                // Children are searched only when no own parameter matches. Each child's whole
                // subtree is searched before the next child, so the first match in source order
                // wins, and the result is null when nothing in the tree matches.
                foreach (IParameterList parameterList in mChildren)
                {
                    retParameter = parameterList.GetParameter(parameterName);
                    if (retParameter != null)
                    {
                        break;
                    }
                }
            }

            return retParameter;
        }

        /// <summary>Get Current value.</summary>
        /// <returns>Pair ParameterPath-ParameterValue. </returns>
        public virtual IDictionary<string, string> GetCurrentValues()
        {
            Dictionary<string, string> retValues = new Dictionary<string, string>();

            foreach (IParameter parameter in mParameters)
            {
                // Exceptions from reading Path or ValueString, or from adding a duplicate or null
                // path, are swallowed. A failing parameter is therefore left out, and the first
                // value seen for a path is kept.
                try
                {
                    retValues.Add(parameter.Path, parameter.ValueString);
                }
                catch
                {
                    ;
                }
            }

            // Own parameters are added before any child's values, so on a duplicate path this
            // list's value is kept over a child's, and an earlier child's value over a later
            // child's.
            foreach (IParameterList parameterList in mChildren)
            {
                IDictionary<string, string> values = parameterList.GetCurrentValues();
                foreach (string path in values.Keys)
                {
                    try
                    {
                        retValues.Add(path, values[path]);
                    }
                    catch
                    {
                        ;
                    }
                }
            }

            return retValues;
        }

        #endregion
    }
}
