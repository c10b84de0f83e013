using System.Collections;
using System.Collections.Generic;

namespace AreaCalculator
{
  /// <summary>
  /// Key to a list of values. The indexer hands out the stored list itself, so removing from it
  /// changes the map; a missing key gives an empty list that is not stored.
  /// </summary>
  internal class MultiMap<K, V> : IEnumerable<KeyValuePair<K, IList<V>>>
  {
    private IDictionary<K, IList<V>> m_dict;

    public MultiMap()
      : this(new Dictionary<K, IList<V>>())
    {
    }

    protected MultiMap(IDictionary<K, IList<V>> dict)
    {
      this.m_dict = dict;
    }

    public void Add(K key, V value)
    {
      IList<V> list;
      if (!this.m_dict.TryGetValue(key, out list))
      {
        list = new List<V>();
        this.m_dict.Add(key, list);
      }
      list.Add(value);
    }

    public bool Remove(K key)
    {
      return this.m_dict.Remove(key);
    }

    public IList<V> this[K key]
    {
      get
      {
        IList<V> list;
        if (this.m_dict.TryGetValue(key, out list))
          return list;
        return new List<V>();
      }
    }

    public IEnumerator<KeyValuePair<K, IList<V>>> GetEnumerator()
    {
      return this.m_dict.GetEnumerator();
    }

    IEnumerator IEnumerable.GetEnumerator()
    {
      return this.GetEnumerator();
    }
  }

  /// <summary>
  /// MultiMap whose enumeration runs in ascending key order.
  /// </summary>
  internal class SortedMultiMap<K, V> : MultiMap<K, V>
  {
    public SortedMultiMap()
      : base(new SortedDictionary<K, IList<V>>())
    {
    }
  }
}
