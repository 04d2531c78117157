namespace Calronia.Optimize
{
    /// <summary>
    /// The parts handed to the engine in one run, those of one material.
    /// </summary>
    public class OptimalPieces2D
    {
        private PartList2D m_PartList;

        public OptimalPieces2D(PartList2D partList)
        {
            m_PartList = partList;
        }

        public PartList2D PartList
        {
            get { return m_PartList; }
        }
    }
}
