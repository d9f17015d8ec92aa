/*
 * Client-side dictionary type derived from the protocol's IdTupleDictionary. Its converter
 * rebuilds a protocol dictionary tree as KlondikeDataDictionary instances.
 */
using System;
using System.Collections.Generic;
using Talbelia.Klondike.KlondikeProtocol.Contracts;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public class KlondikeDataDictionary : IdTupleDictionary
    {
        public KlondikeDataDictionary()
        {
        }

        /// <summary>
        /// Walks the input recursively, so every nested IdTupleDictionary value becomes a new
        /// KlondikeDataDictionary. Other values, including null, are passed to Add unchanged under
        /// the same key. An empty input yields an empty result, while a null input throws.
        /// </summary>
        public static KlondikeDataDictionary Convert(IdTupleDictionary input)
        {
            if (input == null)
                throw new ArgumentNullException(nameof(input));

            KlondikeDataDictionary res = new KlondikeDataDictionary();

            foreach (KeyValuePair<string, object> kvp in input)
            {
                if (kvp.Value is IdTupleDictionary)
                    res.Add(kvp.Key, Convert((IdTupleDictionary)kvp.Value));
                else
                    res.Add(kvp.Key, kvp.Value);
            }


            return res;
        }
    }
}
