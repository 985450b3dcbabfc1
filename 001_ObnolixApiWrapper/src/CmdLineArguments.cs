/*
 * Parses a command-line string array once, when the object is built, into a dictionary whose keys
 * ignore case. An argument that starts with the lead pattern becomes a key, and it takes the next
 * argument as its value unless that one is also a key. Bare values are stored under positional
 * names such as "arg3". Arguments listed in the ignore list are moved into ArgPatternIgnored.
 * Lookups accept a key with or without its lead pattern, because ContainsKey tries the exact form
 * first and then the peeled or decorated form. The value searches scan every stored entry.
 */
using System;
using System.Collections.Generic;

namespace Obnolix.ApiWrapper
{
    public class CmdLineArguments
    {
        public const string DefaultKeyLeadingPattern = "-";
        /// <summary>
        /// Starts at the array length and drops by one for each ignored argument and each key. It
        /// stays 0 for null or empty input.
        /// </summary>
        private int _argCount;

        /// <summary>
        /// Because case is ignored, "-Out" and "-out" share one entry, and a later duplicate
        /// overwrites the earlier value.
        /// </summary>
        readonly Dictionary<string, string> _parsedArguments = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        readonly string _keyLeadingPattern;
        readonly List<string> _argPatternToIgnore;
        readonly List<string> _argPatternIgnored;

        public string this[string key]
        {
            get { return GetValue(key); }
            // A null key is dropped silently, and any other key is stored exactly as given,
            // without adding the lead pattern.
            set
            {
                if (key == null )
                    return;
                _parsedArguments[key] = value;
            }
        }

        public int ArgCount
        {
            get { return _argCount; }
        }

        public string KeyLeadingPattern
        {
            get { return _keyLeadingPattern; }
        }

        public List<string> ArgPatternToIgnore
        {
            get { return _argPatternToIgnore; }
        }

        public List<string> ArgPatternIgnored
        {
            get { return _argPatternIgnored; }
        }

        public CmdLineArguments(String[] args, List<string> argsPatternToIgnore, string keyLeadingPattern)
        {
            // A null or empty pattern falls back to "-".
            _keyLeadingPattern = !string.IsNullOrEmpty(keyLeadingPattern) ? keyLeadingPattern : DefaultKeyLeadingPattern;
            _argPatternToIgnore = argsPatternToIgnore;
            _argPatternIgnored = new List<string>();

            // Returning here leaves ArgCount at 0 and the dictionary empty. The ignore list is
            // then never read, so it may be null only in this case.
            if ( args == null || args.Length == 0 )
                return;

            _argCount = args.Length;
            // Parse the arguments and allow only passed in patterns to be ignored
            Parse(args, argsPatternToIgnore);
        }

        public CmdLineArguments(String[] args, List<string> argsPatternToIgnore)
            : this(args, argsPatternToIgnore, null)
        {
        }

        public bool Contains(string key)
        {
            string adjustedKey;
            return ContainsKey(key, out adjustedKey);
        }

        public string GetPeeledKey(string key)
        {
            if ( !IsKey(key) )
                return key;
            return key.Substring( _keyLeadingPattern.Length );
        }

        public string GetDecoratedKey(string key)
        {
            if ( IsKey(key) )
                return key;
            return _keyLeadingPattern + key;
        }

        public bool IsKey(string str)
        {
            return str.StartsWith( _keyLeadingPattern );
        }

        protected void Parse(String[] args, List<string> argsPatternToIgnore)
        {
            for (int i = 0; i < args.Length; i++)
            {
                // Null entries are skipped but still count toward ArgCount. An entry that exactly
                // matches an ignore pattern is recorded and uncounted.
                if ( args[i] == null || argsPatternToIgnore.Contains( args[i] ) )
                {
                    if ( argsPatternToIgnore.Contains( args[i] ) )
                    {
                        _argPatternIgnored.Add( args[i] );
                        _argCount--;
                    }
                    continue;
                }

                string key = null;
                string value = null;

                // -key (the value could be empty)
                if ( IsKey( args[i] ) )
                {
                    key = args[i];
                    // A key in the last position, or one followed by another key, is stored with a
                    // null value.
                    if ( i + 1 < args.Length )
                    {
                        // -keyno -value
                        if ( !IsKey( args[i + 1] ) )
                        {
                            value = args[i + 1];
                            // Skips the consumed value, so ["-o","f","x"] gives "-o"="f" and
                            // "arg3"="x", with ArgCount 2.
                            i++;
                        }
                    }
                    _argCount--;
                }
                else // value
                {
                    value = args[i];
                }

                // The number comes from the position in the original array, so gaps appear
                // wherever keys, values or ignored entries sat.
                if ( key == null )
                    key = "arg" + ( i + 1 );

                // Parsed keys keep their lead pattern, for example "-o" and not "o".
                _parsedArguments[key] = value;
            }
        }

        /// <summary>
        /// Returns null both for an absent key and for a key parsed without a value. Use Contains
        /// to tell these cases apart.
        /// </summary>
        protected string GetValue(string key)
        {
            string adjustedKey;
            if ( !ContainsKey( key, out adjustedKey ) )
                return null;
            return _parsedArguments[adjustedKey];
        }

        /// <summary>
        /// For example, with "-o" stored, a lookup of "o" misses the exact check, is not
        /// key-shaped, and matches through its decorated form. adjustedKey then becomes "-o".
        /// </summary>
        protected bool ContainsKey(string key, out string adjustedKey)
        {
            adjustedKey = key;
            if ( _parsedArguments.ContainsKey( key ) )
                return true;

            string peeledKey;
            if ( IsKey( key ) )
            {
                peeledKey = GetPeeledKey( key );
                if ( !_parsedArguments.ContainsKey( peeledKey ) )
                    return false;

                adjustedKey = peeledKey;
                return true;
            }

            string pkey = GetDecoratedKey( key );
            if ( !_parsedArguments.ContainsKey( pkey ) )
                return false;

            adjustedKey = pkey;
            return true;
        }

        /// <summary>
        /// Compares ordinally and ignores case, skipping entries whose value is null. A null or
        /// empty search value always gives false.
        /// </summary>
        public virtual bool ContainsValue(string value)
        {
            if ( string.IsNullOrEmpty( value ) )
                return false;
            foreach ( var item in _parsedArguments )
            {
                if ( item.Value != null && item.Value.Equals( value, StringComparison.OrdinalIgnoreCase ) )
                    return true;
            }
            return false;
        }

        public virtual bool ContainsValues(string[] values)
        {
            if ( values == null )
                return false;

            var result = false;
            foreach ( var item in _parsedArguments )
            {
                // The scan runs through every entry without stopping early. The result is true
                // when any stored value equals any given value under invariant-culture,
                // case-ignoring comparison.
                if ( Array.FindIndex( values, t => t.Equals( item.Value, StringComparison.InvariantCultureIgnoreCase ) ) != -1 )
                    result = true;
            }
            return result;
        }

        /// <summary>
        /// Matches when the text occurs anywhere in a value, not only at its start. Only the first
        /// match in enumeration order is used, and the part after its first '#' is returned:
        /// "token#a#b" gives "a".
        /// </summary>
        public bool ContainsValueByPrefix(string prefix, out string adjustedValue)
        {
            if ( string.IsNullOrEmpty( prefix ) )
            {
                adjustedValue = null;
                return false;
            }

            foreach ( var item in _parsedArguments )
            {
                if ( item.Value != null && item.Value.IndexOf( prefix, StringComparison.OrdinalIgnoreCase ) != -1 )
                {
                    var strRemove = item.Value.Split( new[] { "#" }, StringSplitOptions.None );

                    if (strRemove.Length > 1)
                    {
                        adjustedValue = strRemove[1];
                        return true;
                    }

                    // A first match without '#' returns false, even if a later value would
                    // qualify.
                    adjustedValue = null;
                    return false;
                }
            }

            adjustedValue = null;
            return false;
        }
    }
}
