/*
 * Adds list-style editing to the entity collection. The constructor requires a List as the backing
 * store, and every method casts InternalStore back to List for each call. Edits therefore change
 * the caller's original list, and a derived class that assigns a non-List store makes these casts
 * throw.
 */
using System;
using System.Collections.Generic;

namespace Renvarex.DataAccess.Entities.BaseClasses {
    
    public abstract class MutableEntitiesBase<TEntity> : EntitiesBase<TEntity> where TEntity : EntityBase {        
        public MutableEntitiesBase(List<TEntity> store) : base(store) { }
        public void Add(TEntity newEntity) { ((List<TEntity>)InternalStore).Add(newEntity); }
        public void AddRange(IEnumerable<TEntity> collection) { ((List<TEntity>)InternalStore).AddRange(collection); }
        public void Insert(int index, TEntity newEntity) { ((List<TEntity>)InternalStore).Insert(index, newEntity); }
        public void InsertRange(int index, IEnumerable<TEntity> collection) { ((List<TEntity>)InternalStore).InsertRange(index, collection); }
        public void Remove(TEntity entity) { ((List<TEntity>)InternalStore).Remove(entity); }
        public void RemoveAt(int index) { ((List<TEntity>)InternalStore).RemoveAt(index); }
        public void RemoveAll(Predicate<TEntity> match) { ((List<TEntity>)InternalStore).RemoveAll(match); }
        /// <summary>
        /// Each array item removes only the first matching entry, so an entity listed twice removes
        /// two occurrences, and items that are not found are skipped.
        /// </summary>
        public void RemoveMany(TEntity[] collection) {
            foreach (TEntity entity in collection) {
                ((List<TEntity>)InternalStore).Remove(entity);
            }
        }
    }

}
