/*
 * Tracks the lowest and highest session client counts, both plain and distinct, as ranges that
 * only ever widen, and serializes them to and from XML through Serializer. Each setter compares
 * and keeps the new value only if it extends the range, so callers feed in observations through
 * UpdateMinMax or UpdateMinMaxDistinct and read the extremes back.
 */
namespace License.Message.BodyInformation


{
    using License.Message.IO;
    using System;

    [Serializable]
    public class ClientStatus
    {

        /// <summary>
        /// The min fields start at Int32.MaxValue and the max fields at Int32.MinValue, so the
        /// first reported value becomes both extremes. Until a value is reported, the getters
        /// return these sentinels.
        /// </summary>
        private int minCount = Int32.MaxValue;
        private int maxCount = Int32.MinValue;
        private int minDistinctCount = Int32.MaxValue;
        private int maxDistinctCount = Int32.MinValue;
        public ClientStatus()
        {

        }
        public int MaxSessionClientCount
        {
            get { return this.maxCount; }
            set
            {
                if (value > maxCount) maxCount = value;
                return;
            }
        }
        public int MinSessionClientCount
        {
            get { return this.minCount; }
            set
            {
                if (value < minCount) minCount = value;
                return;
            }
        }
        public int MaxSessionClientCountDistinct
        {
            get { return this.maxDistinctCount; }
            set
            {
                if (value > maxDistinctCount) maxDistinctCount = value;
                return;
            }
        }

        public int MinSessionClientCountDistinct
        {
            get { return this.minDistinctCount; }
            set
            {
                if (value < minDistinctCount) minDistinctCount = value;
            }
        }

        /// <summary>
        /// Example: calling this with 5 and then 3 leaves min at 3 and max at 5, and a later 4
        /// changes neither.
        /// </summary>
        public void UpdateMinMax(int value)
        {
            MinSessionClientCount = value;
            MaxSessionClientCount = value;
        }

        public void UpdateMinMaxDistinct(int value)
        {
            MinSessionClientCountDistinct = value;
            MaxSessionClientCountDistinct = value;
        }
        public override string ToString()
        {
            return Serializer.Save<ClientStatus>(this, System.Text.Encoding.ASCII);
        }

        public void FromString(string value)
        {
            try
            {

                if (!string.IsNullOrWhiteSpace(value))
                {
                    // The loaded values go through the widening setters, so they merge with the
                    // current ranges rather than replacing them. XmlSerializer also fills result
                    // through those same setters, starting from the sentinel defaults.
                    ClientStatus result = Serializer.Load<ClientStatus>(value);
                    MaxSessionClientCount = result.MaxSessionClientCount;
                    MinSessionClientCount = result.MinSessionClientCount;
                    MaxSessionClientCountDistinct = result.MaxSessionClientCountDistinct;
                    MinSessionClientCountDistinct = result.MinSessionClientCountDistinct;
                }
            }
            catch (Exception exc)
            {

            }
            return;

        }
    }
}
