/*
 * Wraps one node of a function-definition object graph and exposes it through IFunction. The
 * constructor classifies the node by its runtime type into mType, and every property then switches
 * on mType, casts mFunctionData back to that schema type and reads the matching fields, or returns
 * an empty string, null or a flag default where that type has no such field. SubFunctions wraps
 * child groups in new Function instances, and AllSubFunctions walks them recursively.
 * SetFunctionMenu turns the node and its children into a ToolStripMenuItem tree, using Label, Icon
 * and the status flags. The flags come from the private Status property, which reads only the
 * first status entry of the node.
 */
namespace Draviria.Integration
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.Windows.Forms;
    using Draviria.DeviceSchema;
    using Draviria.Integration.Properties;

    /// <summary>
    /// Specifies the information about a function defined in the DTM function definition document.
    /// </summary>
    public class Function : IFunction
    {
        /// <summary>
        /// Defines the container of the function data.
        /// </summary>
        private object mFunctionData;

        /// <summary>
        /// Defines a function type.
        /// </summary>
        private FunctionTypes mType;

        /// <summary>
        /// Initializes a new instance of the <see cref="Function"/> class.
        /// </summary>
        /// <param name="functionData">The container of the function data.</param>
        public Function(object functionData)
        {
            // The type tests run in order and the first match wins. A null or unrecognised object
            // fails every test and gets Unknown, so afterwards every property falls through to its
            // default value.
            mFunctionData = functionData;
            if (functionData is DTMFunctionsSchemaFunctions)
            {
                mType = FunctionTypes.Functions;
            }
            else if (functionData is DTMFunctionsSchemaStandardFunctions)
            {
                mType = FunctionTypes.StandardFunctions;
            }
            else if (functionData is DTMFunctionsSchemaFunction)
            {
                mType = FunctionTypes.Function;
            }
            else if (functionData is DTMFunctionsSchemaDocument)
            {
                mType = FunctionTypes.Document;
            }
            else if (functionData is DTMFunctionsSchemaStandardFunction)
            {
                mType = FunctionTypes.StandardFunction;
            }
            else
            {
                mType = FunctionTypes.Unknown;
            }
        }

        #region IFunction メンバ
        /// <summary>
        /// Gets the function type.
        /// </summary>
        public virtual FunctionTypes Type
        {
            get { return mType; }
        }

        /// <summary>
        /// Gets the function ID.
        /// </summary>
        public virtual string ID
        {
            get
            {
                // Only Function and StandardFunction nodes carry an ID. If functionIdSpecified is
                // false the result is an empty string, the same as for any other node type, so
                // callers cannot tell an unset ID from a node that has none.
                switch (mType)
                {
                    case FunctionTypes.Function:
                        {
                            int id;
                            DTMFunctionsSchemaFunction schemaFunction = (DTMFunctionsSchemaFunction)mFunctionData;
                            if (schemaFunction.functionIdSpecified)
                            {
                                id = schemaFunction.functionId;
                                // Formatting with the invariant culture makes the ID text, for
                                // example a negative id's sign, independent of the current thread
                                // culture.
                                return id.ToString(CultureInfo.InvariantCulture);
                            }
                            else
                            {
                                return string.Empty;
                            }
                        }

                    case FunctionTypes.StandardFunction:
                        DTMFunctionsSchemaStandardFunction schemaStandardFunction = (DTMFunctionsSchemaStandardFunction)mFunctionData;
                        if (schemaStandardFunction.functionIdSpecified)
                        {
                            return schemaStandardFunction.functionId.ToString(CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            return string.Empty;
                        }
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the application ID.
        /// </summary>
        public virtual string ApplicationId
        {
            get
            {
                switch (mType)
                {
                    case FunctionTypes.StandardFunction:
                        var schemaStandardFunction = (DTMFunctionsSchemaStandardFunction)mFunctionData;
                        var applicationId = schemaStandardFunction.ApplicationId;
                        // A StandardFunction without an ApplicationId child yields an empty string
                        // instead of failing on the null.
                        return applicationId == null ? string.Empty : applicationId.applicationId;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the function name.
        /// </summary>
        public virtual string Name
        {
            get
            {
                switch (mType)
                {
                    case FunctionTypes.Functions:
                        return ((DTMFunctionsSchemaFunctions)mFunctionData).name;
                    case FunctionTypes.StandardFunctions:
                        return ((DTMFunctionsSchemaStandardFunctions)mFunctionData).name;
                    case FunctionTypes.Function:
                        return ((DTMFunctionsSchemaFunction)mFunctionData).name;
                    case FunctionTypes.Document:
                        return string.Empty;
                    case FunctionTypes.StandardFunction:
                        return ((DTMFunctionsSchemaStandardFunction)mFunctionData).name;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the label of the function.
        /// </summary>
        public virtual string Label
        {
            get
            {
                switch (mType)
                {
                    case FunctionTypes.Functions:
                        return ((DTMFunctionsSchemaFunctions)mFunctionData).label;
                    case FunctionTypes.Function:
                        return ((DTMFunctionsSchemaFunction)mFunctionData).label;
                    case FunctionTypes.Document:
                        return ((DTMFunctionsSchemaDocument)mFunctionData).label;
                    case FunctionTypes.StandardFunction:
                        // For a StandardFunction the help text is split on ';', and with two or
                        // more parts the first part is the label. For example, help "Upload;Reads
                        // data" gives Label "Upload". With no ';' the label is instead looked up
                        // in the DisplayNames resources using ApplicationId as the key, in
                        // DisplayNames.Culture.
                        var helpValues = ((DTMFunctionsSchemaStandardFunction)mFunctionData).help.Split(';');
                        return helpValues.Length < 2
                                   ? DisplayNames.ResourceManager.GetString(ApplicationId, DisplayNames.Culture)
                                   : helpValues[0];
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the help message of the function.
        /// </summary>
        public virtual string Help
        {
            get
            {
                switch (mType)
                {
                    case FunctionTypes.Functions:
                        return ((DTMFunctionsSchemaFunctions)mFunctionData).help;
                    case FunctionTypes.Function:
                        return ((DTMFunctionsSchemaFunction)mFunctionData).help;
                    case FunctionTypes.Document:
                        return ((DTMFunctionsSchemaDocument)mFunctionData).help;
                    case FunctionTypes.StandardFunctions:
                        return ((DTMFunctionsSchemaStandardFunctions)mFunctionData).help;
                    case FunctionTypes.StandardFunction:
                        // This mirrors Label: "Upload;Reads data" gives Help "Reads data". With no
                        // ';' the whole help string is returned. With more parts, such as "A;B;C",
                        // only "B" is returned and "C" is dropped.
                        var helpValues = ((DTMFunctionsSchemaStandardFunction)mFunctionData).help.Split(';');
                        return helpValues.Length < 2
                                   ? ((DTMFunctionsSchemaStandardFunction) mFunctionData).help
                                   : helpValues[1];
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the icon of the function.
        /// </summary>
        public virtual Icon Icon
        {
            get
            {
                // Only Function, Document and StandardFunction nodes can carry icons. Every other
                // type leaves schemaIcons null, which leads to a null icon.
                DTMFunctionsSchemaIcon[] schemaIcons = null;

                switch (mType)
                {
                    case FunctionTypes.Function:
                        schemaIcons = ((DTMFunctionsSchemaFunction)mFunctionData).Icon;
                        break;
                    case FunctionTypes.Document:
                        schemaIcons = ((DTMFunctionsSchemaDocument)mFunctionData).Icon;
                        break;
                    case FunctionTypes.StandardFunction:
                        schemaIcons = ((DTMFunctionsSchemaStandardFunction)mFunctionData).Icon;
                        break;
                }

                // Only the path of the first icon entry is used. A null or empty array, or an
                // empty path, means no icon.
                var iconPath = (null == schemaIcons)
                                   ? string.Empty
                                   : (schemaIcons.Length > 0) ? schemaIcons[0].path : string.Empty;

                Icon icon;
                if (string.IsNullOrEmpty(iconPath))
                {
                    icon = null;
                }
                else
                {
                    // Any failure to load the icon file is swallowed and yields null, so the menu
                    // item simply shows no image. A new Icon is created on every get.
                    try
                    {
                        icon = new Icon(iconPath);
                    }
                    catch
                    {
                        icon = null;
                    }
                }

                return icon;
            }
        }
        /// <summary>
        /// Gets a value whether a separator should be set to display before displaying the function in the menu.
        /// </summary>
        public virtual bool Separator
        {
            get
            {
                // The flag is true only when a status entry exists, separator is specified and its
                // value is nonzero. A missing entry or an unspecified value gives false.
                DTMFunctionsSchemaStatus schemaStatus = Status;

                if (null == schemaStatus)
                {
                    return false;
                }
                else if (schemaStatus.separatorSpecified)
                {
                    return (0 != schemaStatus.separator);
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether the function should be displayed in the menu.
        /// </summary>
        public virtual bool Hidden
        {
            get
            {
                DTMFunctionsSchemaStatus schemaStatus = Status;

                if (null == schemaStatus)
                {
                    return false;
                }
                else if (schemaStatus.hiddenSpecified)
                {
                    return (0 != schemaStatus.hidden);
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether the Device is enabled.
        /// </summary>
        public virtual bool Enabled
        {
            get
            {
                // Unlike the other status flags, Enabled defaults to true when there is no status
                // or the value is unspecified, so a node is enabled unless its status explicitly
                // sets enabled to 0.
                DTMFunctionsSchemaStatus schemaStatus = Status;

                if (null == schemaStatus)
                {
                    return true;
                }
                else if (schemaStatus.enabledSpecified)
                {
                    return (0 != schemaStatus.enabled);
                }
                else
                {
                    return true;
                }
            }
        }

        /// <summary>
        /// Gets a value indcicating whether the menu is checked.
        /// </summary>
        public virtual bool Checked
        {
            get
            {
                DTMFunctionsSchemaStatus schemaStatus = Status;

                if (null == schemaStatus)
                {
                    return false;
                }
                else if (schemaStatus.checkedSpecified)
                {
                    return (0 != schemaStatus.@checked);
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether a GUI can be activated from the function.
        /// </summary>
        public virtual bool HasGui
        {
            get
            {
                // Only Function nodes can report a GUI. hasGUI must be both specified and nonzero.
                switch (mType)
                {
                    case FunctionTypes.Function:
                        DTMFunctionsSchemaFunction schemaFunction = (DTMFunctionsSchemaFunction)mFunctionData;
                        if (schemaFunction.hasGUISpecified)
                        {
                            return (0 != schemaFunction.hasGUI);
                        }
                        else
                        {
                            return false;
                        }
                        
                }
                return false;
            }
        }

        /// <summary>
        /// Gets the document path to be activated by the function.
        /// </summary>
        public virtual string DocumentPath
        {
            get
            {
                switch (mType)
                {
                    case FunctionTypes.Document:
                        if (mType == FunctionTypes.Document)
                        {
                            return ((DTMFunctionsSchemaDocument)mFunctionData).path;
                        }
                        break;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the subfunction list.
        /// </summary>
        public virtual IList<IFunction> SubFunctions
        {
            get
            {
                // A new list with new Function wrappers is built on every get. Only Functions and
                // StandardFunctions nodes have children, so every other type returns an empty
                // list.
                var list = new List<IFunction>();

                switch (mType)
                {
                    case FunctionTypes.Functions:
                        {
                            DTMFunctionsSchemaFunctions schemaFunctions = (DTMFunctionsSchemaFunctions)mFunctionData;
                            foreach (var group in schemaFunctions.Group)
                            {
                                list.Add(new Function(group));
                            }
                        }
                        break;
                    case FunctionTypes.StandardFunctions:
                        {
                            DTMFunctionsSchemaStandardFunctions schemaStandardFunctions = (DTMFunctionsSchemaStandardFunctions)mFunctionData;
                            foreach (var groupStandardFunction in schemaStandardFunctions.groupStandardFunctions)
                            {
                                list.Add(new Function(groupStandardFunction));
                            }
                        }
                        break;
                }

                return list;
            }
        }

        /// <summary>
        /// Gets all the subfunction list.
        /// </summary>
        public virtual IList<IFunction> AllSubFunctions
        {
            get
            {
                // SubFunctions is read once, so the same wrappers are both listed and recursed
                // into.
                IList<IFunction> subFunctions = SubFunctions;
                var list = new List<IFunction>(subFunctions);

                // The direct children come first, then each child's full descendant list is
                // appended in child order. For example, children A and B, where A has child A1,
                // give [A, B, A1].
                foreach (IFunction subFunction in subFunctions)
                {
                    list.AddRange(subFunction.AllSubFunctions);
                }

                return list;
            }
        }

        /// <summary>
        /// Sets the function into the specified menu.
        /// </summary>
        /// <param name="toolStripMenuItem">The menu.</param>
        /// <returns>
        /// Menus added by calling this method.
        /// </returns>
        public virtual IList<ToolStripMenuItem> SetFunctionMenu(ToolStripMenuItem toolStripMenuItem)
        {
            // Icon is read once here because each access of the property builds a new Icon from
            // the file.
            Icon icon = Icon;
            if (null == icon)
            {
                toolStripMenuItem.Image = null;
            }
            else
            {
                toolStripMenuItem.Image = icon.ToBitmap();
            }

            // The text is set only for these four types, so a StandardFunctions node keeps
            // whatever text the item already had.
            switch (mType)
            {
                case FunctionTypes.Functions:
                case FunctionTypes.Function:
                case FunctionTypes.Document:
                case FunctionTypes.StandardFunction:
                    toolStripMenuItem.Text = this.Label;
                    break;
            }

            toolStripMenuItem.Visible = !this.Hidden;
            toolStripMenuItem.Enabled = this.Enabled;
            toolStripMenuItem.Checked = this.Checked;
            // The Tag holds this Function so that code handling the menu item can get the function
            // back.
            toolStripMenuItem.Tag = this;

            List<ToolStripMenuItem> addedToolStripMenuItemList = new List<ToolStripMenuItem>();
            ToolStripItemCollection toolStripItemCollection = toolStripMenuItem.DropDownItems;
            // The drop-down is cleared first, so calling this again on the same item rebuilds its
            // children instead of appending duplicates.
            toolStripItemCollection.Clear();

            foreach (IFunction subFunction in this.SubFunctions)
            {
                bool nopFunction;

                // A separator-flagged child gets a separator before its own item. If it also has
                // neither Name nor Label, it is treated as a pure separator and no menu item is
                // created for it.
                if (subFunction.Separator)
                {
                    toolStripItemCollection.Add(new ToolStripSeparator());
                    nopFunction = string.IsNullOrEmpty(subFunction.Name) && string.IsNullOrEmpty(subFunction.Label);
                }
                else
                {
                    nopFunction = false;
                }
                if (!nopFunction)
                {
                    // Only Functions, Function and Document children become menu items.
                    // StandardFunction and StandardFunctions children get no item, although a
                    // separator is still added when they are flagged. The returned list is
                    // flattened: each child item is followed by the items its own call added.
                    switch (subFunction.Type)
                    {
                        case FunctionTypes.Functions:
                        case FunctionTypes.Function:
                        case FunctionTypes.Document:
                            var subToolStripMenuItem = new ToolStripMenuItem();
                            var descendantToolStripMenuItemList = subFunction.SetFunctionMenu(subToolStripMenuItem);
                            toolStripItemCollection.Add(subToolStripMenuItem);
                            addedToolStripMenuItemList.Add(subToolStripMenuItem);
                            addedToolStripMenuItemList.AddRange(descendantToolStripMenuItemList);
                            break;
                    }
                }
            }

            // 子メニューがなくなった場合、メニュー自身を無効とする。
            if (FunctionTypes.Functions == mType)
            {
                // This overrides the Enabled value taken from the status above. The count includes
                // separators, so a group whose only remaining entries are separators stays
                // enabled.
                toolStripMenuItem.Enabled = (0 < toolStripItemCollection.Count);
            }

            return addedToolStripMenuItemList;
        }
        #endregion

        /// <summary>
        /// Gets the status from the DTM function definition file.
        /// </summary>
        private DTMFunctionsSchemaStatus Status
        {
            get
            {
                // Document and Unknown nodes have no status, so every flag property returns its
                // default for them.
                DTMFunctionsSchemaStatus[] schemaStatusArray;
                switch (mType)
                {
                    case FunctionTypes.Functions:
                        schemaStatusArray = ((DTMFunctionsSchemaFunctions)mFunctionData).Status;
                        break;
                    case FunctionTypes.StandardFunctions:
                        schemaStatusArray = ((DTMFunctionsSchemaStandardFunctions)mFunctionData).Status;
                        break;
                    case FunctionTypes.Function:
                        schemaStatusArray = ((DTMFunctionsSchemaFunction)mFunctionData).Status;
                        break;
                    case FunctionTypes.Document:
                        schemaStatusArray = null;
                        break;
                    case FunctionTypes.StandardFunction:
                        schemaStatusArray = ((DTMFunctionsSchemaStandardFunction)mFunctionData).Status;
                        break;
                    default:
                        schemaStatusArray = null;
                        break;
                }

                // Only the first status entry is used. A null or empty array gives null, which
                // each flag property maps to its default.
                DTMFunctionsSchemaStatus schemaStatus = (null == schemaStatusArray) ? null : ((schemaStatusArray.Length > 0) ? schemaStatusArray[0] : null);
                return schemaStatus;
            }
        }
    }
}
