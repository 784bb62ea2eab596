using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using System.Diagnostics;

/// <summary>
/// Документ с деревом графических элементов и списком элементов отображения.
/// </summary>
internal sealed class CaptureDocument : ElementSettings
{
	/// <summary>
	/// Событие изменения состояния.
	/// </summary>
	protected CaptureDocumentRefreshedCallback Refreshed;

	/// <summary>
	/// Событие запроса на прекращение выполнения.
	/// </summary>
	protected CaptureDocumentValidatingCallback Validating;

	/// <summary>
	/// Флаг актуальности списка корневых слоёв.
	/// </summary>
	protected Boolean LayoutValid;

	/// <summary>
	/// Список корневых слоёв.
	/// </summary>
	protected List<TextLayer> Roots = new List<TextLayer>();

	/// <summary>
	/// Список элементов отображения.
	/// </summary>
	protected List<ControlBase> Layers = new List<ControlBase>();

	/// <summary>
	/// Список именованных примитивов.
	/// </summary>
	protected Hashtable NamedItems = new Hashtable();

	/// <summary>
	/// Счетчик для генерации неповторяющихся имен.
	/// </summary>
	protected UInt64 UniqueSuffix = 1;


	/// <summary>
	/// Конструктор.
	/// </summary>
	public CaptureDocument()
	{
		Context = this;
	}


	/// <summary>
	/// Добавление обработчика изменения состояния.
	/// </summary>
	/// <param name="handler">Обработчик, вызываемый при изменении состояния.</param>
	public void AddRefreshedHandler(CaptureDocumentRefreshedCallback handler)
	{
		Refreshed += handler;
	}

	/// <summary>
	/// Удаление обработчика изменения состояния.
	/// </summary>
	/// <param name="handler">Ранее примененный обработчик.</param>
	public void RemoveRefreshedHandler(CaptureDocumentRefreshedCallback handler)
	{
		Refreshed -= handler;
	}

	/// <summary>
	/// Добавление обработчика запроса на прекращение выполнения.
	/// </summary>
	/// <param name="handler">Обработчик, вызываемый при запросе на прекращение выполнения.</param>
	public void AddValidatingHandler(CaptureDocumentValidatingCallback handler)
	{
		Validating += handler;
	}

	/// <summary>
	/// Удаление обработчика запроса на прекращение выполнения.
	/// </summary>
	/// <param name="handler">Ранее примененный обработчик.</param>
	public void RemoveValidatingHandler(CaptureDocumentValidatingCallback handler)
	{
		Validating -= handler;
	}


	/// <summary>
	/// Доступ к списку элементов отображения.
	/// </summary>
	public List<ControlBase> GetLayers()
	{
		return Layers;
	}

	/// <summary>
	/// Доступ к списку корневых слоёв.
	/// </summary>
	public List<TextLayer> GetRoots()
	{
		// The root list is rebuilt lazily; any move, removal, replacement or clear resets
		// LayoutValid so the next call scans the children again.
		if (!LayoutValid)
		{
			Roots.Clear();
			List<VisualElement> others = new List<VisualElement>();

			SequenceWalker walker = GetChildren().GetWalker();
			try
			{
				// Children that are not TextLayer are collected separately and reparented only
				// after the walk, so the sequence is not changed while it is being enumerated.
				while (walker.MoveNext())
				{
					VisualElement element = (VisualElement)walker.GetCurrent();
					if (element is TextLayer)
						Roots.Add((TextLayer)element);
					else
						others.Add(element);
				}
			}
			finally
			{
				// The walker is disposed only if it implements IDisposable; the finally block runs
				// even when the cast of an element throws.
				IDisposable disposable = walker as IDisposable;
				if (disposable != null)
					disposable.Dispose();
			}

			// Документ не содержит слоёв: создаётся слой по умолчанию.
			if (Roots.Count == 0)
			{
				// Without any layer the document would have nowhere to put loose elements, so a
				// default root is created and appended to the tree.
				TextLayer defaultRoot = new TextLayer(StringTable.ResolveString(-1508994825));
				AppendChild(defaultRoot);
				Roots.Add(defaultRoot);
			}

			// Loose top-level elements always go into the last root layer, which is the default
			// one when the document had no layers.
			foreach (VisualElement other in others)
				MoveTo(other, Roots[Roots.Count-1]);

			// MoveTo raises RaiseMoved, which clears LayoutValid, so the flag must be set only
			// after all moves are done.
			LayoutValid = true;
		}
		return Roots;
	}

	/// <summary>
	/// Сброс документа и создание слоя по умолчанию.
	/// </summary>
	public void Refresh()
	{
		// If a Validating handler cancels, the document is left as it is and no default root is
		// added.
		if (!TryValidate())
			return;
		AddRoot(StringTable.ResolveString(-1508994825));
		InvalidateLayers();
	}

	/// <summary>
	/// Загрузка документа из XML-файла.
	/// </summary>
	public Boolean LoadFromXml(String path)
	{
		if (!TryValidate())
			return false;

		String loadTimer = StringTable.ResolveString(-1508994843);
		String nodeTimer = StringTable.ResolveString(-1508994834);
		PerfTimer.StartTimer(loadTimer);
		PerfTimer.ResetTimer(nodeTimer);

		XmlDocument doc = new XmlDocument();
		// With a null resolver, external DTDs and entities referenced by the file are not fetched
		// during Load.
		doc.XmlResolver = null;
		try
		{
			doc.Load(path);
			// Only the first element with the expected tag is loaded; any later ones are ignored.
			XmlNode root = doc.GetElementsByTagName(StringTable.ResolveString(-1508993716))[0];
			if (root == null)
				return false;
			Load(root);
		}
		catch (Exception)
		{
			return false;
		}

		// Timers and trace output are only reached on success, so a failed load leaves the load
		// timer running.
		InvalidateLayers();
		PerfTimer.StopTimer(loadTimer);

		String msFormat = StringTable.ResolveString(-1508994889);
		String msSuffix = StringTable.ResolveString(-1508994882);
		Trace.WriteLine(StringTable.ResolveString(-1508994920) + PerfTimer.GetLastElapsedMs(loadTimer).ToString(msFormat) + msSuffix);
		Trace.WriteLine(StringTable.ResolveString(-1508994911) + PerfTimer.GetTotalMs(nodeTimer).ToString(msFormat) + msSuffix);
		Trace.WriteLine(StringTable.ResolveString(-1508995002) + PerfTimer.GetCount(nodeTimer));
		Trace.WriteLine(StringTable.ResolveString(-1508994952) + PerfTimer.GetAverageMs(nodeTimer).ToString(msFormat) + msSuffix);
		return true;
	}

	/// <summary>
	/// Запрос на сброс документа: если обработчик не отменил его, дерево очищается.
	/// </summary>
	public void Validate()
	{
		TryValidate();
	}

	/// <summary>
	/// Запрос на сброс документа; возвращает true, если дерево очищено.
	/// </summary>
	private Boolean TryValidate()
	{
		Boolean cancel = false;
		// The cancel flag is passed by reference; the last handler in the delegate chain to write
		// it decides.
		if (Validating != null)
			Validating(this, ref cancel);

		if (!cancel)
		{
			Clear();
			if (Refreshed != null)
				Refreshed(this);
		}
		return !cancel;
	}

	/// <summary>
	/// Отрисовка всех примитивов.
	/// </summary>
	public override void Draw(PaintEventArgs e)
	{
		// Antialiasing is set once here and applies to every layer drawn below.
		e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
		foreach (TextLayer node in GetRoots())
			node.Draw(e);
	}

	/// <summary>
	/// Отрисовать всё в новое изображение.
	/// </summary>
	public Bitmap RenderToBitmap()
	{
		RectangleF bounds = GetBounds();
		// Width and height are truncated toward zero, so bounds of 99.7 x 50.2 give a 99 x 50
		// bitmap; zero or negative bounds make the Bitmap constructor throw.
		Bitmap bitmap = new Bitmap((Int32)bounds.Width, (Int32)bounds.Height);

		Graphics graphics = Graphics.FromImage(bitmap);

		// The clip rectangle is the rounded bounds, which can be one pixel larger than the bitmap.
		Draw(new PaintEventArgs(graphics, Rectangle.Round(bounds)));

		return bitmap;
	}

	/// <summary>
	/// Добавление нового элемента отображения.
	/// </summary>
	public void AddLayer(ControlBase layer)
	{
		Layers.Add(layer);
		// The layer is told about the document before invalidation so it can repaint from the
		// current tree.
		layer.SetDocument(this);
		InvalidateLayers();
	}

	/// <summary>
	/// Удаление элемента отображения.
	/// </summary>
	public void RemoveLayer(ControlBase layer)
	{
		Layers.Remove(layer);
	}

	/// <summary>
	/// Удаление всех элементов отображения.
	/// </summary>
	public void ClearLayers()
	{
		Layers.Clear();
	}

	/// <summary>
	/// Перерисовка всех элементов отображения.
	/// </summary>
	public void InvalidateLayers()
	{
		foreach (ControlBase layer in Layers)
			layer.Invalidate();
	}

	/// <summary>
	/// Инвалидация участка, занимаемого элементом.
	/// </summary>
	public void InvalidateItem(VisualElement node)
	{
		if (node == null)
			return;

		Rectangle rt = Rectangle.Round(node.GetBounds());
		// Five pixels of margin on each side cover antialiased edges and strokes that extend past
		// the geometric bounds.
		rt.Inflate(5, 5);
		foreach (ControlBase wt in Layers)
			wt.Invalidate(rt);
	}


	/// <summary>
	/// Создает объект узла дерева по тегу.
	/// </summary>
	public TreeNode CreateItem(String tagName)
	{
		TreeNode node = null;

		// The root tag is matched by string before interning, so it never gets an interned id.
		if (tagName == StringTable.ResolveString(-1508993540))
		{
			// Это корень дерева
			return new TextLayer();
		}
		// The ids depend on the order in which StringInterner first saw each tag; unknown tags
		// return null and are skipped by the caller.
		int type = StringInterner.GetOrAddId(tagName);

		// Создаются только указанные типы, остальные не рассматриваются.
		switch (type)
		{
			case 2: node = new ThumbnailCapture(); break;
			case 6: node = new CircleShape(); break;
			case 7: node = new GroupElement(); break;
			case 9: node = new LineShape(); break;
			case 14: node = new ImageElement3(); break;
			case 16: node = new PathShape(); break;
			case 17: node = new TextPath(); break;
			case 19: node = new RoundedRectShape(); break;
			default: node = null; break;
		}

		return node;
	}

	/// <summary>
	/// Создание нового корневого слоя.
	/// </summary>
	public void AddRoot(String tagName)
	{
		TextLayer node = new TextLayer(tagName);

		// Добавление узла в дерево
		AppendChild(node);
	}

	/// <summary>
	/// Получение корневого слоя с указанным номером.
	/// </summary>
	public TextLayer GetRoot(Int32 index)
	{
		List<TextLayer> nodes = GetRoots();
		return nodes[index];
	}

	/// <summary>
	/// Изменение имени корневого слоя.
	/// </summary>
	public void SetRootValue(Int32 index, String text)
	{
		// Roots is indexed directly without GetRoots, so it relies on the list having been built
		// already.
		TextLayer node = Roots[index];
		node.SetName(text);
	}

	/// <summary>
	/// Поиск объекта, попадающего в указанную точку.
	/// </summary>
	public VisualElement HitTest(PointF pt)
	{
		return HitTestFrom(pt, -1);
	}

	/// <summary>
	/// Поиск объекта, попадающего в указанную точку.
	/// </summary>
	public VisualElement HitTestFrom(PointF pt, Int32 scope)
	{
		// Scope -1 searches all layers; any other value must be a valid index into the root list.
		if (scope != -1)
		{
			return GetRoots()[scope].HitTest(pt);
		}
		else
		{
			// Перебрать слои в обратном порядке.
			for (Int32 i = GetRoots().Count-1; i >= 0; i--)
			{
				VisualElement match = GetRoots()[i].HitTest(pt);
				if (match != null)
					return match;
			}
		}

		return null;
	}

	/// <summary>
	/// Разрешение имени, начиная с указанного.
	/// </summary>
	public String MakeUniqueName(String baseName, String name)
	{
		// A base name is returned unchanged only if no object is registered under it.
		if (baseName != null)
			if (FindByName(baseName) == null)
				return baseName;

		// Подобрать имя с числовым суффиксом, которого еще нет в списке.
		String tmpname = name;
		// The suffix counter is shared by the whole document and never reset, so names keep
		// increasing, e.g. item1, item2, item3 across different prefixes.
		do
			tmpname = name + (UniqueSuffix++);
		while (FindByName(tmpname) != null);
		return tmpname;
	}

	/// <summary>
	/// Регистрация именованного объекта.
	/// </summary>
	public void RegisterName(TreeNode htmlObject, String name)
	{
		// Names are mapped through the interner, so each new name adds an entry there even when
		// only looking it up.
		Int32 objId = StringInterner.GetOrAddId(name);
		if (htmlObject != null)
			NamedItems[objId] = htmlObject;
		else
			NamedItems.Remove(objId);
	}

	/// <summary>
	/// Получение объекта по имени.
	/// </summary>
	public TreeNode FindByName(String name)
	{
		Int32 objId = StringInterner.GetOrAddId(name);
		if (NamedItems.Contains(objId))
			return (TreeNode)NamedItems[objId];
		else
			return null;
	}

	/// <summary>
	/// Очистка дерева: сброс списков именованных объектов и корневых слоёв.
	/// </summary>
	protected override void ClearChildren()
	{
		if (NamedItems != null)
		{
			NamedItems.Clear();
		}
		if (Roots != null)
		{
			Roots.Clear();
		}
		// Roots must be rebuilt after clearing, otherwise GetRoots would return an empty cached
		// list.
		LayoutValid = false;
		base.ClearChildren();
	}

	/// <summary>
	/// Оповещение о перемещении объекта.
	/// </summary>
	protected override void RaiseMoved(TreeNode parent, TreeNode aChild)
	{
		LayoutValid = false;
		base.RaiseMoved(parent, aChild);
	}

	/// <summary>
	/// Оповещение об удалении объекта.
	/// </summary>
	protected override void RaiseRemoved(TreeNode parent, TreeNode aChild)
	{
		LayoutValid = false;
		base.RaiseRemoved(parent, aChild);
	}

	/// <summary>
	/// Оповещение о замене объекта.
	/// </summary>
	protected override void RaiseReplaced(TreeNode parent, TreeNode aChild, TreeNode aBefore)
	{
		LayoutValid = false;
		base.RaiseReplaced(parent, aChild, aBefore);
	}
}
