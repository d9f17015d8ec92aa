/*
 * Dictionary type for measurement data, built on IdTupleDictionary, with a deep conversion from
 * any IdTupleDictionary.
 */
#region using

using System;
using System.Collections.Generic;
using Talbelia.Yukon.YukonProtocol.Contracts;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Dictionary to store information related to measurement data.
    /// </summary>
    public class YukonDataDictionary : IdTupleDictionary
    {
        public YukonDataDictionary() { }

        /// <summary>
        /// Walks the input recursively: each value that is an IdTupleDictionary, including one that
        /// is already a YukonDataDictionary, is rebuilt as a new YukonDataDictionary, and every
        /// other value is added under the same key unchanged. A null value fails the type test and
        /// is added as null. For example, {a: 1, b: {c: 2}} becomes a YukonDataDictionary whose b
        /// is also a YukonDataDictionary. A null input throws ArgumentNullException.
        /// </summary>
        public static YukonDataDictionary Convert(IdTupleDictionary input)
        {
            if(input == null) throw new ArgumentNullException("input");

            var result = new YukonDataDictionary();
            foreach (var element in input)
            {
                if (element.Value is IdTupleDictionary)
                {
                    result.Add(element.Key, Convert((IdTupleDictionary) element.Value));
                }
                else
                {
                    result.Add(element.Key, element.Value);
                }
            }

            return result;
        }
    }
}
