/*
 * Contract for a generic object store that inserts, looks up, lists, updates and deletes typed
 * records, and creates an empty data file.
 */
using System.Collections.Generic;

namespace XMLDB
{
    public interface DataBase
    {
        int Insert<T>(T _t);
        T Select<T>(string name);
        List<T> Select<T>(string progerty, string v);
        List<T> SelectAll<T>();
        int Update<T>(T _t, string key);
        int Update<T>(T _t);
        int Delete<T>(T _t);
        void CreateData(string path);
    }
}
