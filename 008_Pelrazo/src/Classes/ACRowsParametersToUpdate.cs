/*
 * Nested observable collections for a table of parameter updates: the outer one holds rows, and
 * each row holds parameters plus a separate WhereParameterToUpdate.
 */
using System.Collections.ObjectModel;

namespace Pelrazo.Classes
{
    public class ACRowsParametersToUpdate : ObservableCollection<ACRowParametersToUpdate>
    {
        public ACRowsParametersToUpdate()
        {
        }
    }

    public class ACRowParametersToUpdate : ObservableCollection<ACParameterToUpdate>
    {
        //-->Properties
        ACParameterToUpdate _WhereParameterToUpdate = null;
        /// <summary>
        /// Setting this property raises no collection or property change notification.
        /// </summary>
        public ACParameterToUpdate WhereParameterToUpdate
        {
            get
            {
                return _WhereParameterToUpdate;
            }
            set
            {
                _WhereParameterToUpdate = value;
            }
        }
        //<--Properties

        //-->Constructors
        public ACRowParametersToUpdate()
        {

        }
        //<--Constructors
    }
}
