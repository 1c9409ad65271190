using System.Collections.Generic;

namespace Model
{
    /// <summary>
    /// An input file of a report: its full path and what was read from it.
    /// </summary>
    public class GTOutputData
    {
        public string FileName { get; set; }
        public string FileContents { get; set; }
    }

    /// <summary>
    /// The input files of the chosen folder and the ones selected for conversion, shared by the
    /// explorer, the toolbar and the input/output views.
    /// </summary>
    public class ExplorerModel
    {
        private readonly List<GTOutputData> outputDataList = new List<GTOutputData>();
        private readonly List<GTOutputData> selectedOutputDataList = new List<GTOutputData>();

        /// <summary>
        /// False while a folder is part of the selection.
        /// </summary>
        public bool IsFile { get; set; } = true;

        public List<GTOutputData> getOutputDataList()
        {
            return outputDataList;
        }

        public List<GTOutputData> getSelectedOutputDataList()
        {
            return selectedOutputDataList;
        }

        public void ClearSelectedList()
        {
            selectedOutputDataList.Clear();
        }

        /// <summary>
        /// Adds the entry of file to the selection; a file of folderPath not listed yet is added
        /// to both lists.
        /// </summary>
        public void FilterSelectedFiles(string file, List<GTOutputData> list, string folderPath)
        {
            GTOutputData data = list.Find(i => i.FileName.Equals(file));
            if (data == null)
            {
                data = new GTOutputData { FileName = file, FileContents = string.Empty };
                list.Add(data);
            }

            if (!selectedOutputDataList.Contains(data))
            {
                selectedOutputDataList.Add(data);
            }
        }
    }
}
