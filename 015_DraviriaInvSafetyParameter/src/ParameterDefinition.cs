/*
 * Holds one parameter's specification, read from a dictionary of tag names to text: its number and
 * name, where it sits (block, offset, size), scale, display kind, unit, menu choices and raw
 * default, minimum and maximum. Parse fills a definition from a full set of tags and throws
 * ParameterDefinitionException when a tag is missing or a value is malformed. ParseDifferential
 * then overlays name, unit and menu text onto that definition, so it depends on the DisplayKind
 * that Parse set earlier. The display kind separates numeric parameters from menu parameters.
 * Numeric ones are range-checked against the raw limits and scaled and formatted through Utility
 * using Scale. Menu ones map raw values to text through ValueSettings, which SplitOptions builds
 * from a quoted list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Describes parameter's specification.
    /// </summary>
    public class ParameterDefinition
    {
        // Variables
        private string _No;
        /// <summary>
        /// _No has no initializer, so No stays null until Parse runs. The fields below start as
        /// empty text or zero, and _DisplayKind starts as SignedValue, the enum's zero value.
        /// </summary>
        private string _Name = "";
        private int _Block = 0;
        private int _OffsetAddress = 0;
        private int _Size = 0;
        private int _Scale = 0;
        private DisplayKindType _DisplayKind;
        /// <summary>
        /// Maps a raw value to its menu text and is filled only for Menu and MenuOnly. Parse and
        /// ParseDifferential clear and refill this same instance rather than replacing it.
        /// </summary>
        private Dictionary<long, string> _ValueSettings = new Dictionary<long, string>();
        private string _Unit = "";
        
        /// <summary>
        /// These are raw, unscaled values as they appear in the definition; Scale converts them to
        /// the decimals that are displayed.
        /// </summary>
        private long _DefaultData = 0;
        private long _MinData = 0;
        private long _MaxData = 0;

        /// <summary>
        /// Parameter No.
        /// </summary>
        public string No
        {
            get
            {
                return _No;
            }
            private set
            {
                _No = value;
            }
        }

        /// <summary>
        /// Parameter Name.
        /// </summary>
        public string Name
        {
            get
            {
                return _Name;
            }
            private set
            {
                _Name = value;
            }
        }

        /// <summary>
        /// Block address.
        /// </summary>
        public int Block
        {
            get
            {
                return _Block;
            }
            private set
            {
                _Block = value;
            }
        }

        /// <summary>
        /// An offset from the head of the block.
        /// </summary>
        public int OffsetAddress
        {
            get
            {
                return _OffsetAddress;
            }
            private set
            {
                _OffsetAddress = value;
            }
        }

        /// <summary>
        /// The data size. The unit is byte.
        /// </summary>
        public int Size
        {
            get
            {
                return _Size;
            }
            private set
            {
                _Size = value;
            }
        }

        /// <summary>
        /// Passed to every Utility scaling and formatting call. Parse leaves it unchanged when the
        /// Scale tag is absent.
        /// </summary>
        public int Scale
        {
            get
            {
                return _Scale;
            }
            private set
            {
                _Scale = value;
            }
        }

        public DisplayKindType DisplayKind
        {
            get
            {
                return _DisplayKind;
            }
            private set
            {
                _DisplayKind = value;
            }
        }

        /// <summary>
        /// There is no setter, but callers receive the live dictionary and can change its entries
        /// directly.
        /// </summary>
        public Dictionary<long, string> ValueSettings
        {
            get
            {
                return _ValueSettings;
            }
        }

        /// <summary>
        /// Unit indication
        /// </summary>
        public string Unit
        {
            get
            {
                return _Unit;
            }
            private set
            {
                _Unit = value;
            }
        }
        
        /// <summary>
        /// The default data value.
        /// </summary>
        public long DefaultData
        {
            get
            {
                return _DefaultData;
            }
            private set
            {
                _DefaultData = value;
            }
        }

        /// <summary>
        /// The minimum data value.
        /// </summary>
        public long MinData
        {
            get
            {
                return _MinData;
            }
            private set
            {
                _MinData = value;
            }
        }

        /// <summary>
        /// The maximum data value.
        /// </summary>
        public long MaxData
        {
            get
            {
                return _MaxData;
            }
            private set
            {
                _MaxData = value;
            }
        }

        /// <summary>
        /// These scaled counterparts of the raw default, maximum and minimum are used only by the
        /// text properties below.
        /// </summary>
        private decimal DefaultDataValue
        {
            get
            {
                return Utility.ScaleValue(DefaultData, Scale);
            }
        }

        private decimal MaxDataValue
        {
            get
            {
                return Utility.ScaleValue(MaxData, Scale);
            }
        }

        private decimal MinDataValue
        {
            get
            {
                return Utility.ScaleValue(MinData, Scale);
            }
        }

        public bool IsSelect
        {
            get
            {
                // Only the two numeric kinds return false, so Menu, MenuOnly and any other enum
                // value count as a selection from ValueSettings.
                if (DisplayKind == DisplayKindType.SignedValue || DisplayKind == DisplayKindType.UnsignedValue)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
        }

        public bool IsSigned
        {
            get
            {
                // Only SignedValue counts as signed, so both menu kinds report false.
                if (DisplayKind == DisplayKindType.SignedValue)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Converts in both directions with this definition's Scale. IsInRange(decimal) relies on
        /// UnscaleValue to get back a raw value it can compare with the limits.
        /// </summary>
        public decimal ScaleValue(long value)
        {
            return Utility.ScaleValue(value, Scale);
        }

        public long UnscaleValue(decimal value)
        {
            return Utility.UnscaleValue(value, Scale);
        }

        public string DefaultDataText
        {
            get
            {
                if (IsSelect)
                {
                    // DefaultData must be a key of ValueSettings, or the indexer throws
                    // KeyNotFoundException; unlike GetValueText, this has no "***" fallback.
                    return ValueSettings[DefaultData];
                }
                else
                {
                    return Utility.FormatValue(DefaultDataValue, Scale);
                }
            }
        }

        /// <summary>
        /// Default min data text.
        /// </summary>
        public string MinDataText
        {
            get
            {
                // Menus have no range, so both the minimum and maximum text are empty.
                if (IsSelect)
                {
                    return "";
                }
                else
                {
                    return Utility.FormatValue(MinDataValue, Scale);
                }
            }
        }

        /// <summary>
        /// Default max data text
        /// </summary>
        public string MaxDataText
        {
            get
            {
                if (IsSelect)
                {
                    return "";
                }
                else
                {
                    return Utility.FormatValue(MaxDataValue, Scale);
                }
            }
        }

        public string GetValueText(long value)
        {
            if (IsSelect)
            {
                // A raw value with no menu entry is shown as "***" instead of throwing.
                if (!ValueSettings.ContainsKey(value))
                {
                    return "***";
                }
                else
                {
                    return (string)ValueSettings[value];
                }
            }
            else
            {
                // Takes a raw value, scales it and then formats it with the same Scale.
                return Utility.FormatValue(Utility.ScaleValue(value, Scale), Scale);
            }
        }

        /// <summary>
        /// Expects a value that is already scaled, unlike GetValueText, which takes a raw value.
        /// </summary>
        public string FormatValueText(decimal value)
        {
            return Utility.FormatValue(value, Scale);
        }

        /// <summary>
        /// Leaves No, Block, OffsetAddress and Size untouched. It sets DisplayKind to
        /// UnsignedValue, which differs from SignedValue, the value a new instance starts with.
        /// </summary>
        public void Reset()
        {
            Name = "";
            Scale = 0;
            DisplayKind = DisplayKindType.UnsignedValue;
            ValueSettings.Clear();
            Unit = "";
            DefaultData = 0;
            MinData = 0;
            MaxData = 0;
        }

        /// <summary>
        /// Fields are written as soon as each one is read. A throw partway through therefore leaves
        /// the earlier fields updated and the later ones as they were.
        /// </summary>
        public void Parse(Dictionary<string, string> data)
        {
            // check tag
            string[] needTags = { "No", "Name", "Block", "OffsetAddress", "Size", "DefaultData", "DisplayKind" };
            // All required tags are checked before any field is written, so a missing tag leaves
            // the object unchanged.
            foreach (string t in needTags)
            {
                if (!data.ContainsKey(t))
                    throw new ParameterDefinitionException("No tag:" + t);
            }

            try
            {
                No = Utility.Dequotize(data["No"]);
                Name = Utility.Dequotize(data["Name"]);
                Block = int.Parse(data["Block"]);
                OffsetAddress = int.Parse(data["OffsetAddress"]);
                Size = int.Parse(data["Size"]);
                // Parsed with int.Parse, so a value outside the int range throws
                // OverflowException, which the FormatException catch below does not wrap.
                DefaultData = int.Parse(data["DefaultData"]);

                if (data.ContainsKey("Unit"))
                {
                    Unit = Utility.Dequotize(data["Unit"]);
                }

                // Runs only after Block, OffsetAddress, Size and DefaultData have already been
                // assigned.
                if (String.IsNullOrEmpty(No) || String.IsNullOrEmpty(Name))
                {
                    throw new ParameterDefinitionException("No or Name empty");
                }

                // not essential setting.
                if (data.ContainsKey("Scale"))
                {
                    Scale = int.Parse(data["Scale"]);
                }

                // Compares the dequotized text exactly and case-sensitively, but the error message
                // shows the tag's text before dequotizing.
                switch (Utility.Dequotize(data["DisplayKind"]))
                {
                    case "SignedValue":
                        DisplayKind = DisplayKindType.SignedValue;
                        break;
                    case "UnsignedValue":
                        DisplayKind = DisplayKindType.UnsignedValue;
                        break;
                    case "Menu":
                        DisplayKind = DisplayKindType.Menu;
                        break;
                    case "MenuOnly":
                        DisplayKind = DisplayKindType.MenuOnly;
                        break;
                    default:
                        throw new ParameterDefinitionException("unknown DisplayKind:" + data["DisplayKind"]);
                }

                // Menu kinds require ValueSettings and ignore MinData and MaxData; numeric kinds
                // require both limits and ignore ValueSettings.
                if (IsSelect)
                {
                    // check the ValueSettings.
                    if (!data.ContainsKey("ValueSettings"))
                    {
                        throw new ParameterDefinitionException("No tag:ValueSettings");
                    }

                    // For Menu, each choice number is put in front of its text, so 3:"Fast"
                    // becomes "3: Fast"; MenuOnly keeps just "Fast".
                    Dictionary<long, string> csvlist = SplitOptions(data["ValueSettings"], DisplayKind == DisplayKindType.Menu);
                    // Replaces every earlier choice, but the dictionary instance itself stays the
                    // same.
                    ValueSettings.Clear();
                    foreach (long key in csvlist.Keys)
                    {
                        ValueSettings[key] = csvlist[key];
                    }
                }
                else
                {
                    if (!data.ContainsKey("MinData"))
                    {
                        throw new ParameterDefinitionException("No tag:MinData");
                    }
                    if (!data.ContainsKey("MaxData"))
                    {
                        throw new ParameterDefinitionException("No tag:MaxData");
                    }

                    // These limits are raw values that IsInRange(long) compares directly; values
                    // outside the int range throw OverflowException.
                    MinData = int.Parse(data["MinData"]);
                    MaxData = int.Parse(data["MaxData"]);
                }
            }
            catch (FormatException e)
            {
                // Wraps only format errors. ParameterDefinitionExceptions thrown above pass
                // through unchanged.
                throw new ParameterDefinitionException("Bad parameter format", e);
            }
        }

        /// <summary>
        /// Requires the No tag but never compares or stores it. DisplayKind, Scale, Block, the
        /// limits and the default keep their existing values.
        /// </summary>
        public void ParseDifferential(Dictionary<string, string> data)
        {
            // check tag
            if (!data.ContainsKey("No"))
            {
                throw new ParameterDefinitionException("No tag:No");
            }

            if (data.ContainsKey("Name"))
            {
                Name = Utility.Dequotize(data["Name"]);
            }

            if (data.ContainsKey("Unit"))
            {
                Unit = Utility.Dequotize(data["Unit"]);
            }

            // Uses the DisplayKind from the earlier Parse, and for numeric kinds any ValueSettings
            // tag is ignored.
            if (IsSelect)
            {
                // check the ValueSettings.
                if (data.ContainsKey("ValueSettings"))
                {
                    Dictionary<long, string> csvlist = SplitOptions(data["ValueSettings"], DisplayKind == DisplayKindType.Menu);
                    // The new list replaces the old choices entirely, so any choice not repeated
                    // in the differential data is dropped.
                    ValueSettings.Clear();
                    List<long> keys = new List<long>();
                    keys.AddRange(csvlist.Keys);

                    foreach (long key in keys)
                    {
                        ValueSettings[key] = csvlist[key];
                    }
                }
            }
        }

        /// <summary>
        /// Menu values always pass. A numeric value passes only if it lies within MinData..MaxData
        /// inclusive: with limits 0 and 100, 100 passes and 101 fails.
        /// </summary>
        public bool IsInRange(long value)
        {
            if (IsSelect)
            {
                return true;
            }
            else
            {
                if (value < MinData || value > MaxData)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
        }

        public bool IsInRange(decimal value)
        {
            // Converts the displayed decimal back to a raw value first, so the check applies to
            // whatever UnscaleValue returns.
            return IsInRange(UnscaleValue(value));
        }

        /// <summary>
        /// These states track where SplitOptions is: at the first digit of a key, in the rest of
        /// the key, at the opening quote, inside the text, or just after a quote inside the text.
        /// </summary>
        private enum OptionParsingState
        {
            TOP_OF_TAG,
            IN_TAG,
            TOP_OF_VALUE,
            IN_VALUE,
            IN_VALUE_QUOTE
        };

        /// <summary>
        /// Turns text such as 1:"Low",2:"High" into {1: "Low", 2: "High"}. No spaces are allowed
        /// around ':' or ',', a doubled quote inside the text stands for one quote, and a repeated
        /// key keeps its last text.
        /// </summary>
        private Dictionary<long, string> SplitOptions(string text, bool addNumber)
        {
            Dictionary<long, string> option = new Dictionary<long, string>();
            OptionParsingState state = OptionParsingState.TOP_OF_TAG;

            try
            {
                int current_pos = 0;
                string current_tag = null;
                StringBuilder sb = new StringBuilder();

                for (current_pos = 0; current_pos < text.Length; current_pos++)
                {
                    char c = text[current_pos];
                    switch (state)
                    {
                        case OptionParsingState.TOP_OF_TAG:
                            // A key must begin with a digit, so a sign or a leading space is
                            // rejected.
                            if (c < '0' || c > '9')
                            {
                                throw new ParameterDefinitionException("Bad Option Tag:" + text);
                            }

                            // Empties the buffer left over from the previous entry before starting
                            // to collect the new key.
                            sb.Length = 0;
                            sb.Append(c);

                            state = OptionParsingState.IN_TAG;
                            break;
                        case OptionParsingState.IN_TAG:
                            if (c == ':')
                            {
                                current_tag = sb.ToString();
                                sb.Length = 0;

                                state = OptionParsingState.TOP_OF_VALUE;
                            }
                            else
                            {
                                // Only digits may come before the ':'.
                                if (c < '0' || c > '9')
                                {
                                    throw new ParameterDefinitionException("Bad Option Tag:" + text);
                                }

                                sb.Append(c);
                            }
                            break;
                        case OptionParsingState.TOP_OF_VALUE:
                            // The opening quote is not stored, and the buffer starts empty for the
                            // text.
                            if (c != '"')
                            {
                                throw new ParameterDefinitionException("Not quoted option:" + text);
                            }

                            sb.Length = 0;

                            state = OptionParsingState.IN_VALUE;
                            break;
                        case OptionParsingState.IN_VALUE:
                            // Every character is appended, including a quote, because a quote only
                            // turns out to be the closing one if the next character is a comma or
                            // the input ends.
                            sb.Append(c);
                            if (c == '"')
                            {
                                state = OptionParsingState.IN_VALUE_QUOTE;
                            }
                            break;
                        case OptionParsingState.IN_VALUE_QUOTE:
                            // Traced for 1:"A",2:"B": after A and the quote the buffer holds A",
                            // so the comma removes the trailing quote and stores "A" under key 1.
                            if (c == ',')
                            {
                                // Remove extra "
                                sb.Length--;

                                if (addNumber)
                                {
                                    option[long.Parse(current_tag)] = current_tag + ": " + sb.ToString();
                                }
                                else
                                {
                                    option[long.Parse(current_tag)] = sb.ToString();
                                }
                                sb.Length = 0;

                                state = OptionParsingState.TOP_OF_TAG;
                            }
                            else if (c == '"')
                            {
                                // A second quote right after a quote makes it a literal quote. The
                                // first quote is already in the buffer, so "" ends up as one ".
                                state = OptionParsingState.IN_VALUE;
                            }
                            else
                            {
                                throw new ParameterDefinitionException("Quoting error:" + text);
                            }
                            break;
                    }
                }

                // even though linefeed found, ignore it and treated as an option value.
                if (state != OptionParsingState.IN_VALUE_QUOTE)
                {
                    // The input must end just after a closing quote. Empty text, a trailing comma
                    // and an unclosed quote all end up here.
                    throw new ParameterDefinitionException("Not closed quote");
                }
                else if (state == OptionParsingState.IN_VALUE_QUOTE)
                {
                    // The buffer holds at least the closing quote, so an empty last text such as
                    // 2:"" gives length 1 and that entry is skipped, whereas an empty text in an
                    // earlier entry is stored.
                    if (sb.Length > 1)
                    {
                        // Remove extra "
                        sb.Length--;
                        if (addNumber)
                        {
                            option[long.Parse(current_tag)] = current_tag + ": " + sb.ToString();
                        }
                        else
                        {
                            option[long.Parse(current_tag)] = sb.ToString();
                        }
                    }
                }

                return option;
            }
            catch (Exception ex)
            {
                // Every failure is wrapped again here, including the ParameterDefinitionExceptions
                // thrown above and a key too large for long, so the specific cause is in
                // InnerException.
                throw new ParameterDefinitionException("Error in option:" + text, ex);
            }
        }
    }
}
