/*
 * Empty data-contract root that every entity type in the collections must derive from.
 */
using System.Runtime.Serialization;

namespace Renvarex.DataAccess.Entities.BaseClasses {
    
    [DataContract]
    public abstract class EntityBase { }

}
